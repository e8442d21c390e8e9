' Handles the sort settings and the machine/port "group" mode of the form. Sort parameters are
' read from the board into text boxes and cached fields, checked on edit, and written back only as
' needed. Ticking the group box loads a group file from the parent directory into Machine and
' lists the machine names. Selecting a machine fills ListBoxPorts and the 1-based iPortGroupe
' array. The version check and the save-to-all routines then walk iPortGroupe, changing m_LCICPort
' or the current RS485 address for each entry and restoring the original one afterwards.
Option Strict Off
Option Explicit On
Partial Public Class FrmTORLATOS
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refreshes only the range size. Read_LCIC_WIM fills txtRangeSize, falling back to
    ''' cD_SORT_RANGE_SIZE, and the text is then parsed into RealArraySortRangeSize.
    ''' </summary>
    Private Sub Read_Sort_W_Parameters()
        Dim Dump_Str As String

        Dump_Str = ""
        ' Cleared before reading, so the flag shows only whether this read fell back to a default.
        Is_Default_Value = False
        Me.Read_LCIC_WIM(cR_SORT_RANGE_SIZE_N, txtRangeSize, "0", Dump_Str, cD_SORT_RANGE_SIZE)
        ' CInt throws if the box does not hold a number, so this relies on Read_LCIC_WIM leaving
        ' numeric text in txtRangeSize.
        RealArraySortRangeSize = CInt(txtRangeSize.Text)

    End Sub
    ''' <summary>
    ''' Re-reads all four sort parameters and the maximum load into their text boxes, then parses
    ''' each box into its cached field. The write routine compares against these cached fields, so
    ''' it calls this routine at its end to bring them back in line with the board.
    ''' </summary>
    Private Sub Read_New_Sort_W_Parameters()
        Dim Dump_Str As String

        Dump_Str = ""
        Is_Default_Value = False
        ' The delta weight uses the current resolution format, while the counts and times use the
        ' integer format "0".
        Me.Read_LCIC_WIM(cR_SORT_StableDeltaWeight, txtStableDeltaWeight, gsCurResolutionFormat, Dump_Str, cD_SORT_StableDeltaWeight)
        fStableDeltaWeight = CSng(txtStableDeltaWeight.Text)

        Me.Read_LCIC_WIM(cR_SORT_StabilizationTime, TxtStabilizationTime, "0", Dump_Str, cD_SORT_StabilizationTime)
        iStabilizationTime = CInt(TxtStabilizationTime.Text)

        Me.Read_LCIC_WIM(cR_SORT_StabilizationTimeout, txtSortStabilizationTimeout, "0", Dump_Str, cD_SORT_StabilizationTimeout)
        iSortStabilizationTimeout = CInt(txtSortStabilizationTimeout.Text)

        Me.Read_LCIC_WIM(cR_SORT_RANGE_SIZE_N, txtRangeSize, "0", Dump_Str, cD_SORT_RANGE_SIZE)
        RealArraySortRangeSize = CInt(txtRangeSize.Text)

        ' The maximum load uses a literal command with "100000" as its default and shares txtWork
        ' as scratch space, so txtWork's text is overwritten here.
        Me.Read_LCIC_WIM("R4" & vbCr, txtWork, "0.0", Dump_Str, "100000")
        fMaximumLoad = CSng(txtWork.Text)


    End Sub
    ''' <summary>
    ''' Keeps the range size in the 2 to 10 range through the shared validator, which also receives
    ''' the cached field.
    ''' </summary>
    Private Sub txtRangeSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRangeSize.TextChanged
        Txt_box_Changed(sender, 2, 10, RealArraySortRangeSize)

    End Sub

    ''' <summary>
    ''' Group mode for COM ports. Reads the COM-port group file, lists its machines, and sets
    ''' PARAM_UseAllMachineCard from the checkbox.
    ''' </summary>
    Private Sub ChkGroup__Click_forALL_PORTS()
        Dim i As Integer

        ' The path is relative to the current directory. Without the file, only the group frame
        ' and the set-group button stay visible, and nothing is loaded.
        If Not System.IO.File.Exists("..\GroupsFile.txt") Then
            MessageBox.Show("Please first run the program 'SetGroups.exe'. ", cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GrGroup.Visible = True
            GrMachines.Visible = False
            GrPorts.Visible = False
            btnSetGroup.Visible = True
            Exit Sub
        End If

        GrGroup.Visible = True
        GrMachines.Visible = True
        GrPorts.Visible = True
        ' Must run before the list is filled, because it sets Machine() and
        ' iTotalNumberOfMachines. It picks its file from RS485address_Flag, which ChkGroup_Click
        ' sets first.
        LoadDataForListBox()
        ListboxGroup.Items.Clear()

        For i = 1 To iTotalNumberOfMachines
            ListboxGroup.Items.Add(Machine(i).MachineName)
        Next i

        ' The frame was forced visible above and now follows the checkbox, so unticking hides it
        ' again.
        GrGroup.Visible = (ChkGroup.CheckState = System.Windows.Forms.CheckState.Checked)
        If ChkGroup.CheckState = System.Windows.Forms.CheckState.Checked Then
            PARAM_UseAllMachineCard = 1
            All_Boards_With_TheSameVersion_Flag = True
        Else
            PARAM_UseAllMachineCard = 0
        End If
        ' Selecting the first machine raises SelectedValueChanged, which calls CreatePortList(1)
        ' and so fills ListBoxPorts and iPortGroupe.
        ListboxGroup.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Same flow as the COM-port version, but it reads the RS485 group file and relabels the port
    ''' list for addresses. It also hides the set-group button and, in group mode, the sort-range
    ''' button.
    ''' </summary>
    Private Sub ChkGroup__Click_for_RS485()
        Dim GroupsFileForRS485 As String = "..\GroupsFileRS485.txt"
        Dim i As Integer

        If Not System.IO.File.Exists(GroupsFileForRS485) Then
            ' After this message, End stops the whole application, so a missing RS485 group file
            ' is fatal here, not just a warning.
            MessageBox.Show("File " & GroupsFileForRS485 & _
                    " not found." & vbLf & vbCr & "Please first run the program '" & _
                    "SetGroupsRS485.exe'." & _
                    vbLf & vbCr & "This application will terminate.", _
                  cAttention, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            GrGroup.Visible = True
            GrMachines.Visible = False
            GrPorts.Visible = False
            GrPorts.Text = "Address(es)"
            GrPorts.Width = 0.5 * (GrGroup.Width)

            btnSetGroup.Visible = False
            End
            Exit Sub
        End If

        GrGroup.Visible = True
        GrMachines.Visible = True
        GrPorts.Visible = True

        LoadDataForListBox()
        ListboxGroup.Items.Clear()

        For i = 1 To iTotalNumberOfMachines
            ListboxGroup.Items.Add(Machine(i).MachineName)
        Next i

        GrGroup.Visible = (ChkGroup.CheckState = System.Windows.Forms.CheckState.Checked)
        If ChkGroup.CheckState = System.Windows.Forms.CheckState.Checked Then
            PARAM_UseAllMachineCard = 1
            All_RS485_Boards_With_TheSameVersion_Flag = True
            ' The flag was set True on the line above, so this always hides btnSortRange while
            ' RS485 group mode is ticked.
            btnSortRange.Visible = Not All_RS485_Boards_With_TheSameVersion_Flag

        Else
            PARAM_UseAllMachineCard = 0
        End If

        ListboxGroup.SelectedIndex = 0
        GrPorts.Text = "Address(es)"
        ' The list now holds RS485 addresses, so the frame is renamed and resized. For example, a
        ' GrGroup width of 300 gives 120, with Option Strict Off letting the Double result go into
        ' Width.
        GrPorts.Width = 0.4 * (GrGroup.Width)

        btnSetGroup.Visible = False

    End Sub

    ''' <summary>
    ''' Chooses the group mode from the RS485 address box: a positive address selects the RS485
    ''' file, and anything else selects the COM-port file.
    ''' </summary>
    Private Sub ChkGroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkGroup.Click
        Dim RS485_Address As Integer

        If IsNumeric2(txtRS485address.Text) Then
            RS485_Address = Convert.ToInt32(txtRS485address.Text)
        Else
            DoStop()
        End If
        ' If the text was not numeric and DoStop returns, RS485_Address keeps its default of 0 and
        ' the COM-port branch runs.
        If RS485_Address > 0 Then
            RS485address_Flag = True
            ChkGroup__Click_for_RS485()
        Else
            RS485address_Flag = False
            ChkGroup__Click_forALL_PORTS()
        End If
    End Sub
    Private Sub ListboxGroup_SelectedValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListboxGroup.SelectedValueChanged
        Dim MachineNumber As Integer
        Dim MachineName As String

        ' The list index is 0-based, while Machine() is 1-based, hence the +1 below.
        MachineNumber = eventSender.SelectedIndex ' MachineNumber start with 0
        MachineName = eventSender.Items.Item(MachineNumber).ToString

        CreatePortList(MachineNumber + 1)

    End Sub

    ''' <summary>
    ''' Copies the chosen machine's 1-based PortList into ListBoxPorts, then parses the items back
    ''' into iPortGroupe(1..n). The group loops later read this array by list position.
    ''' </summary>
    Private Sub CreatePortList(ByVal MachineNumber As Integer)
        Dim i As Integer
        Dim NumberPortsInList As Integer

        ListBoxPorts.Items.Clear()
        With Machine(MachineNumber)
            For i = 1 To .PortListSize
                ListBoxPorts.Items.Add(.PortList(i))
            Next i

            NumberPortsInList = ListBoxPorts.Items.Count

            ' Item i of the list becomes iPortGroupe(i + 1), so ListBoxPorts.SelectedIndex = i - 1
            ' in the loops points at the entry for iPortGroupe(i).
            For i = 0 To NumberPortsInList - 1
                iPortGroupe(i + 1) = CInt(ListBoxPorts.Items.Item(i))
            Next i
        End With

    End Sub
    ''' <summary>
    ''' Parses a group file of "Name: value" lines. The first line is read and ignored. Each machine
    ''' block is then a name line, one line per port, and a line containing "End of Machine # ".
    ''' Blocks with at least one port become Machine(1..n).
    ''' </summary>
    Private Sub LoadDataForListBox()

        Dim ReadFileNumber As Integer = FreeFile()
        Dim i, PortsNumber As Integer
        Dim IsTherePorts As Boolean
        Dim GroupsFileForCOMPORTS As String = "..\GroupsFile.txt"
        Dim Machine_Name As String
        Dim Line_Str As String

        IsTherePorts = False

        If Not RS485address_Flag Then
            GroupsFileForCOMPORTS = "..\GroupsFile.txt"
        Else
            GroupsFileForCOMPORTS = "..\GroupsFileRS485.txt"
        End If

        Try
            FileOpen(ReadFileNumber, GroupsFileForCOMPORTS, OpenMode.Input)

            ' The header line's value is read into tmp_Str and then replaced; it is not used.
            Dim tmp_Str As String = GetParamValue(LineInput(ReadFileNumber))
            i = 0

            Do Until EOF(ReadFileNumber)
                i = i + 1
                Machine_Name = GetParamValue(LineInput(ReadFileNumber))

                PortsNumber = 0
                IsTherePorts = False

                ' PortsNumber also counts the end-marker line, so the machine receives PortsNumber
                ' - 1 ports. For example, a name line, then "Port: 3", "Port: 5", then the end
                ' marker give PortsNumber 3, two ports, and iPortListTemp(1..2) = 3 and 5.
                Do
                    PortsNumber = PortsNumber + 1
                    Line_Str = LineInput(ReadFileNumber)
                    tmp_Str = Line_Str
                    ' A port line without a colon makes GetParamValue return "-1", so it ends up
                    ' in DoStop, just like a stored value of -1 or a non-numeric value.
                    If tmp_Str.IndexOf("End of Machine # ") < 0 Then
                        tmp_Str = GetParamValue(tmp_Str)
                        If Not IsNumeric2(tmp_Str) Then
                            DoStop()
                        Else
                            If tmp_Str <> "-1" Then
                                iPortListTemp(PortsNumber) = Convert.ToInt32(tmp_Str)
                                IsTherePorts = True
                            Else
                                DoStop()
                            End If
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                'Read all ports, imbraced  in one  Machine
                If IsTherePorts Then
                    'i-th Machine
                    Machine(i) = New MachinePortsList(Machine_Name, PortsNumber - 1, iPortListTemp)

                    ' i is stepped back for a block with no ports, so the Machine slots stay
                    ' contiguous and the total is the number of blocks that had ports.
                    iTotalNumberOfMachines = i
                Else
                    i = i - 1
                End If

            Loop

            ' Reaching the end of the file inside a block makes LineInput throw. Any exception
            ' closes the file and calls DoStop, leaving the Machine entries already built in
            ' place.
            FileClose(ReadFileNumber)
        Catch ex As Exception
            FileClose(ReadFileNumber)
            DoStop()
        End Try

    End Sub

    ''' <summary>
    ''' Looks for the group-setup program in the current directory and starts it without waiting for
    ''' it.
    ''' </summary>
    Private Sub btnSetGroup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnSetGroup.Click
        Dim sRunString As String

        sRunString = CurDir() & "\SetGroup.exe "
        If System.IO.File.Exists(sRunString) Then
            Shell(sRunString, AppWinStyle.NormalFocus)
        Else
            MessageBox.Show("File: " & sRunString & " not found", cAttention)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Writes the sort parameters to the parent directory in the same "Name: value" form that
    ''' GetParamValue splits on its first colon. It overwrites any earlier file.
    ''' </summary>
    Private Sub CreateSortParamFile()
        Dim ParamFile As Integer
        ParamFile = FreeFile()

        FileOpen(ParamFile, "..\SortParamFile.txt", OpenMode.Output)

        PARAM_PortNumber = m_LCICPort
        PARAM_Baudrate = iBaudRateCur
        PARAM_FirstActiveRS485address = iFirstRS485Address


        PrintLine(ParamFile, "PortNumber: " & CStr(PARAM_PortNumber))
        PrintLine(ParamFile, "Baudrate: " & CStr(PARAM_Baudrate))
        ' The selected list index is 0-based, so it is written as a 1-based machine number: index
        ' 0 is written as 1.
        PrintLine(ParamFile, "MachineNumber: " & (PARAM_ListboxGroup_SelectedIndex + 1))
        PrintLine(ParamFile, "RangeSize: " & PARAM_RangeSize)
        PrintLine(ParamFile, "UseAllMachineCard:" & PARAM_UseAllMachineCard)
        PrintLine(ParamFile, "FirstActiveRS485address: " & PARAM_FirstActiveRS485address)
        PrintLine(ParamFile, "All Copyrights belong to Example Corp.")
        PrintLine(ParamFile, "")

        FileClose(ParamFile)
    End Sub

    ''' <summary>
    ''' Starts the sort-ranges program from the current directory, disables btnSortRange, and sets
    ''' SortingForm_Is_Opened_Flag.
    ''' </summary>
    Private Sub RunSortRangesForm()
        Dim sRunString As String
        Dim ParamFile As String

        ParamFile = CStr(1)

        sRunString = CurDir() & "\LCIC-4CH-SORT-RANGES.exe "

        If System.IO.File.Exists(sRunString) Then
            lblErrMessage.Visible = True
            lblErrMessage.Text = csRS485Please_Wait0
            btnSortRange.Enabled = False
            ' Shell returns without waiting for the program, so the wait text set just above is
            ' cleared right after the launch.
            Shell(sRunString, AppWinStyle.NormalFocus)
            SortingForm_Is_Opened_Flag = True

            lblErrMessage.Text = ""
            Me.Refresh()
        Else
            MessageBox.Show("File: " & sRunString & " not found", cAttention)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Writes a one-line file in the current directory, replacing any earlier one.
    ''' </summary>
    Private Sub CreateRunSortRangesForm()
        Dim ParamFile As Integer
        ParamFile = FreeFile()

        FileOpen(ParamFile, "RunSortRangesForm.txt", OpenMode.Output)

        PrintLine(ParamFile, "RunSortRangesForm.txt: ")

        FileClose(ParamFile)

    End Sub

    ''' <summary>
    ''' Returns "" when group mode is off or every port matches. It returns "-1" when a listed port
    ''' fails Is_LCIC_Port. Otherwise it returns the comma-separated list of ports whose
    ''' sCard_version differs from the version seen on the current port.
    ''' </summary>
    Private Function Are_All_Boards_inGroup_With_TheSameVersion() As String
        Dim i As Integer
        Dim j As Integer
        Dim ErrBoardGroupStr As String
        Dim TmpStr As String
        ErrBoardGroupStr = ""

        If PARAM_UseAllMachineCard = 0 Then
            Are_All_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr
            Exit Function
        End If

        ' The reference version is sCard_version as it stands after checking the current
        ' m_LCICPort.
        If Is_LCIC_Port(m_LCICPort) Then
            TmpStr = sCard_version
        Else
            DoStop()
        End If

        Dim CurrentPort As Integer

        CurrentPort = m_LCICPort
        Dim ListBox_Size As Integer
        ListBox_Size = ListBoxPorts.Items.Count
        i = 0
        ' Each pass closes the link, switches m_LCICPort and the comm port to iPortGroupe(i), and
        ' checks that port. The counter leaves the loop once it goes past the list size.
        Do
            m_CommPort.Close()
            i = i + 1
            If i > ListBox_Size Then
                Exit Do
            End If
            j = iPortGroupe(i)
            m_LCICPort = j
            m_CommPort.Port = j

            If Is_LCIC_Port(m_LCICPort) Then
                If TmpStr = sCard_version Then

                Else
                    ' Mismatches build up with a leading separator. For example, ports 3 and 7
                    ' give ", 3, 7".
                    ErrBoardGroupStr = ErrBoardGroupStr & ", " & j.ToString
                End If

            Else
                ' A port that fails the check turns group mode off, restores the original port,
                ' and reports "-1" without showing the mismatch message.
                ChkGroup.Checked = False
                GrGroup.Visible = False
                PARAM_UseAllMachineCard = 0
                m_CommPort.Close()
                m_LCICPort = CurrentPort
                m_CommPort.Port = CurrentPort
                Are_All_Boards_inGroup_With_TheSameVersion = "-1"
                Exit Function
            End If

            ListBoxPorts.SelectedIndex = i - 1

        Loop While PARAM_UseAllMachineCard = 1 AndAlso i <= ListBox_Size

        m_CommPort.Close()
        ' Strips the leading ", ", so ", 3, 7" becomes "3, 7" both in the message and in the
        ' returned value. It also turns group mode off.
        If ErrBoardGroupStr.Length > 2 Then
            If ErrBoardGroupStr.Substring(0, 2) = ", " Then
                MessageBox.Show("The controller(s) with the following port(s): " & ErrBoardGroupStr.Substring(2) & _
            " run with controller version differ from " & TmpStr, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ChkGroup.Checked = False
                GrGroup.Visible = False
                PARAM_UseAllMachineCard = 0
                Are_All_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr.Substring(2)
                Exit Function
            End If
        End If
        ' The save button is enabled only when no mismatch was found.
        If ErrBoardGroupStr = "" Then
            Do_mm_button_Enabled(btnSaveToBoard, True)
        End If
        Are_All_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr
    End Function

    ''' <summary>
    ''' RS485 version of the check. The comm port stays the same, and each list entry is treated as
    ''' an address stored in CurrRS485Address and iFirstRS485Address. The return values match those
    ''' of the port-based check.
    ''' </summary>
    Private Function Are_All_RS485_Boards_inGroup_With_TheSameVersion() As String
        Dim i As Integer
        Dim j As Integer
        Dim ErrBoardGroupStr As String
        Dim TmpStr As String
        ErrBoardGroupStr = ""

        If PARAM_UseAllMachineCard = 0 Then
            Are_All_RS485_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr
            Exit Function
        End If

        If Is_LCIC_Port(m_LCICPort) Then
            TmpStr = sCard_version
        Else
            DoStop()
        End If

        Dim CurrentAddress As Integer

        CurrentAddress = CurrRS485Address
        Dim ListBox_Size As Integer
        ListBox_Size = ListBoxPorts.Items.Count
        i = 0
        Do
            m_CommPort.Close()
            i = i + 1
            If i > ListBox_Size Then

            Else
                j = iPortGroupe(i)
                CurrRS485Address = j
                iFirstRS485Address = CurrRS485Address

                If Is_LCIC_Port(m_LCICPort) Then
                    If TmpStr = sCard_version Then

                    Else
                        ErrBoardGroupStr = ErrBoardGroupStr & ", " & j.ToString
                    End If

                Else
                    m_CommPort.Close()
                    CurrRS485Address = CurrentAddress
                    iFirstRS485Address = CurrRS485Address
                    ChkGroup.Checked = False
                    GrGroup.Visible = False
                    PARAM_UseAllMachineCard = 0
                    Are_All_RS485_Boards_inGroup_With_TheSameVersion = "-1"
                    Exit Function
                    Continue Do
                End If

                ListBoxPorts.SelectedIndex = i - 1
            End If

            ' Loops while group mode is on and entries remain. After the last entry, the original
            ' address is restored before leaving.
            If PARAM_UseAllMachineCard = 1 Then
                If i <= ListBox_Size Then
                    Continue Do
                End If
                CurrRS485Address = CurrentAddress
                iFirstRS485Address = CurrRS485Address
                If Is_LCIC_Port(m_LCICPort) Then

                Else
                End If
            End If
            Exit Do
        Loop

        m_CommPort.Close()
        If ErrBoardGroupStr.Length > 2 Then
            If ErrBoardGroupStr.Substring(0, 2) = ", " Then
                MessageBox.Show("The controller(s) with the following port(s): " & ErrBoardGroupStr.Substring(2) & _
            " run with controller version differ from " & TmpStr, cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ChkGroup.Checked = False
                GrGroup.Visible = False
                PARAM_UseAllMachineCard = 0
                Are_All_RS485_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr.Substring(2)
                Exit Function
            End If
        End If
        If ErrBoardGroupStr = "" Then
            Do_mm_button_Enabled(btnSaveToBoard, True)
        End If
        Are_All_RS485_Boards_inGroup_With_TheSameVersion = ErrBoardGroupStr
    End Function

    ''' <summary>
    ''' Writes the filters to every port in the group, then returns to the original port for the WIM
    ''' parameters and the board reset.
    ''' </summary>
    Private Sub SaveToBoard_All_PORT_FiltersNew()
        Dim i As Integer
        Dim j As Integer
        Dim ListBox_Size As Integer

        m_CommPort.Close()

        Dim CurrentPort As Integer = m_LCICPort
        ListBox_Size = ListBoxPorts.Items.Count
        i = 0
        Do
            i = i + 1
            If i > ListBox_Size Then
                ' The flag is set only after a full pass, so every port in the first group save
                ' gets SaveToBoard_Filters(1), and later saves pass 0.
                If Not First_Save_To_All_Boards Then
                    First_Save_To_All_Boards = True
                End If
                GoTo Fin_All
            End If

            j = iPortGroupe(i)
            m_LCICPort = j

            ListBoxPorts.SelectedIndex = i - 1
            m_CommPort.Port = j

            If Not First_Save_To_All_Boards Then
                SaveToBoard_Filters(1)
            Else
                If PortCounter = 0 Then
                    PortCounter = 0
                End If
                SaveToBoard_Filters(0)
            End If

        Loop While i <= ListBox_Size

        Fin_All:
        m_CommPort.Close()
        ' The port in use before the loop is restored here, so these apply to that port.
        m_LCICPort = CurrentPort
        m_CommPort.Port = CurrentPort
        ' m_LCICPort was restored just above, so the WIM parameters and the reset go to the port
        ' that was active before the loop.
        SaveToBoard_WIM_Parameters()
        Do_Board_Reset(iBaudRateCur)
        ' A bar still at 0 is moved to 10 and the wait text is shown; any other value jumps to the
        ' maximum. The bar is hidden either way.
        If ProgressBar1.Value = 0 Then
            lblErrMessage.Text = csRS485Please_Wait0
            lblErrMessage.Visible = True
            ProgressBar1.Value = 10
        Else
            ProgressBar1.Value = ProgressBar1.Maximum
        End If
        ProgressBar1.Visible = False

        Do_btnSaveToBord_Enabled(False)
        btnSaveToBoard.ForeColor = Color.LightGray

        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds the stabilization frame from the existing time and delta-weight controls, sized
    ''' cSR200 by 130, and places it inside GrPackageDitection.
    ''' </summary>
    Private Sub CreateGrStabilization()
        With GrStabilization
            .Anchor = System.Windows.Forms.AnchorStyles.Bottom
            .BackColor = System.Drawing.SystemColors.Control
            .Controls.Add(TxtStabilizationTime)
            .Controls.Add(LBLUnitStabilizationTime)
            .Controls.Add(LBLStabilizationTime)
            .Controls.Add(txtStableDeltaWeight)
            .Controls.Add(LBLUnitStableDeltaWeight)
            .Controls.Add(LBLStableDeltaWeight)

            .Location = New System.Drawing.Point(5, 20)
            .Name = "GrStabilization"
            .Size = New System.Drawing.Size(cSR200, 130)
            .TabIndex = 160
            .TabStop = False
            .Text = "Stabilization Parameters"
        End With
        GrPackageDitection.Controls.Add(GrStabilization)
        GrStabilization.Visible = True

    End Sub
    ''' <summary>
    ''' Writes the four sort parameters through the save helpers. When All_or_new is 1, the cached
    ''' values are replaced with zeros while the helpers run and then put back.
    ''' </summary>
    Public Sub SaveToBoard_SORT_W_ParametersNew(ByVal All_or_new As Integer)

        Dim fStableDeltaWeight_tmp As Single
        Dim iStabilizationTime_tmp As Integer
        Dim iSortStabilizationTimeout_tmp As Integer
        Dim RealArraySortRangeSize_tmp As Integer
        ' The helpers receive these zeros in place of the last values read, instead of the cached
        ' ones.
        If All_or_new = 1 Then
            fStableDeltaWeight_tmp = fStableDeltaWeight
            iStabilizationTime_tmp = iStabilizationTime
            iSortStabilizationTimeout_tmp = iSortStabilizationTimeout
            RealArraySortRangeSize_tmp = RealArraySortRangeSize
            fStableDeltaWeight = 0.0
            iStabilizationTime = 0
            iSortStabilizationTimeout = 0
            RealArraySortRangeSize = 0
        End If

        If_fParam_is_New_Then_Save_to_Board _
            (txtStableDeltaWeight, fStableDeltaWeight, cW_SORT_StableDeltaWeight)

        If_Param_is_New_Then_Save_to_Board _
                            (TxtStabilizationTime, iStabilizationTime, cW_SORT_StabilizationTime)

        If_Param_is_New_Then_Save_to_Board _
            (txtSortStabilizationTimeout, iSortStabilizationTimeout, cW_SORT_StabilizationTimeout)

        If_Param_is_New_Then_Save_to_Board _
                (txtRangeSize, RealArraySortRangeSize, cW_SORT_RANGE_SIZE_N)
        If All_or_new = 1 Then
            fStableDeltaWeight = fStableDeltaWeight_tmp
            iStabilizationTime = iStabilizationTime_tmp
            iSortStabilizationTimeout = iSortStabilizationTimeout_tmp
            RealArraySortRangeSize = RealArraySortRangeSize_tmp

        End If
        ' Re-reading replaces all the cached values with what the board now reports, including
        ' those just put back.
        Read_New_Sort_W_Parameters()
    End Sub

    Private Sub TxtStabilizationTime_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtStabilizationTime.TextChanged
        Txt_box_Changed(sender, iStabilizationTimeMin, iStabilizationTimeMax, iStabilizationTime)

    End Sub

    Private Sub txtStableDeltaWeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStableDeltaWeight.TextChanged
        Txt_box_Changed(sender, fStableDeltaWeightMin, fStableDeltaWeightMax, fStableDeltaWeight)

    End Sub

    Private Sub txtSortStabilizationTimeout_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSortStabilizationTimeout.TextChanged
        ' The timeout's lower limit follows the stabilization time. For example, a time of "5"
        ' sets iSortStabilizationTimeoutMin to 5. While that box is not numeric, the timeout is
        ' not validated.
        If IsNumeric2(TxtStabilizationTime.Text) Then
            iSortStabilizationTimeoutMin = CInt(Convert.ToSingle(TxtStabilizationTime.Text))
            Txt_box_Changed(sender, iSortStabilizationTimeoutMin, iSortStabilizationTimeoutMax, iSortStabilizationTimeout)
        End If

    End Sub


    ''' <summary>
    ''' Returns everything after the first colon, keeping any leading space, or "-1" if there is no
    ''' colon. For example, "PortNumber: 3" gives " 3", and "a:b:c" gives "b:c".
    ''' </summary>
    Private Function GetParamValue(ByVal ParamName__Paramvalue As String) As String

        Dim i As Integer
        Dim tmpStr As String

        tmpStr = ParamName__Paramvalue

        i = tmpStr.IndexOf(":")
        If i >= 0 Then
            tmpStr = tmpStr.Substring(i + 1)
            GetParamValue = tmpStr
        Else
            GetParamValue = "-1"
        End If
    End Function

    ''' <summary>
    ''' Writes the full parameter set to each RS485 address in the group. For each address it
    ''' updates iFirstRS485Address and txtRS485address before saving, then restores both.
    ''' </summary>
    Private Sub SaveToBoard_AllRS485Address()
        Dim i As Integer
        Dim TmpAddress As Integer

        m_CommPort.Close()

        'Setup address
        Dim CurrentAddress As Integer = iFirstRS485Address
        Dim ListBox_Size As Integer
        ListBox_Size = ListBoxPorts.Items.Count
        i = 0
        Do
            i = i + 1
            If i > ListBox_Size Then
                If Not First_Save_To_All_Boards Then
                    First_Save_To_All_Boards = True
                End If
                GoTo Fin_All
            End If

            TmpAddress = iPortGroupe(i)
            ' SaveToBoard_Parameters gets its target from these values, so they are set before
            ' each call.
            iFirstRS485Address = TmpAddress
            If Is_LCIC_Port(m_LCICPort) Then

            Else
            End If
            ListBoxPorts.SelectedIndex = i - 1

            ' Keeps the address box showing the address currently being written.
            txtRS485address.Text = CStr(TmpAddress)
            If Not First_Save_To_All_Boards Then
                SaveToBoard_Parameters(1)
            Else
                If PortCounter = 0 Then
                    PortCounter = 0
                End If

                SaveToBoard_Parameters(0)
            End If

        Loop While i <= ListBox_Size

        Fin_All:
        ' end of ALL groups. Restore old CurrentAddress in to connection Ports section 
        iFirstRS485Address = CurrentAddress
        ' Restores the text as well, so the box shows the user's own address again.
        txtRS485address.Text = CStr(CurrentAddress)

        If Is_LCIC_Port(m_LCICPort) Then

        Else
        End If
        m_CommPort.Close()


        If ProgressBar1.Value = 0 Then
            lblErrMessage.Text = csRS485Please_Wait0
            lblErrMessage.Visible = True
            ProgressBar1.Value = 10

        Else
            ProgressBar1.Value = ProgressBar1.Maximum

        End If
        ' Sleeps on the calling thread for 2.2 seconds, so the form does not respond during the
        ' wait.
        Threading.Thread.Sleep(2200)
        ProgressBar1.Visible = False

        Do_btnSaveToBord_Enabled(False)

        btnSaveToBoard.ForeColor = Color.LightGray
        Exit Sub
    End Sub
    ''' <summary>
    ''' Writes the filters and auto-zero settings to each RS485 address in the group. On the first
    ''' group save it passes 1 to both writers, as the port version does, then restores the address
    ''' and resets the board.
    ''' </summary>
    Private Sub SaveToBoard_AllRS485Address_FiltersNew()
        Dim i As Integer
        Dim TmpAddress As Integer
        Dim ListBox_Size As Integer

        m_CommPort.Close()

        'Setup address
        Dim CurrentAddress As Integer = iFirstRS485Address

        ListBox_Size = ListBoxPorts.Items.Count
        i = 0
        Do
            i = i + 1
            If i > ListBox_Size Then
                If Not First_Save_To_All_Boards Then
                    First_Save_To_All_Boards = True
                End If
                GoTo Fin_All
            End If

            TmpAddress = iPortGroupe(i)
            iFirstRS485Address = TmpAddress

            If Is_LCIC_Port(m_LCICPort) Then

            Else
            End If
            ListBoxPorts.SelectedIndex = i - 1

            If Not First_Save_To_All_Boards Then
                SaveToBoard_Filters(1)
                SaveToBoard_AutoZero_Parameters(1)
            Else
                If PortCounter = 0 Then
                    PortCounter = 0
                End If
                SaveToBoard_Filters(0)
                SaveToBoard_AutoZero_Parameters(0)
            End If

        Loop While i <= ListBox_Size

        Fin_All:
        ' end of ALL groups. Restore old CurrentAddress in to connection Ports section 
        iFirstRS485Address = CurrentAddress

        If Is_LCIC_Port(m_LCICPort) Then

        Else
        End If
        m_CommPort.Close()
        ' The reset runs once, after every address has been written and the original address
        ' restored.
        Do_Board_Reset(iBaudRateCur)
        If ProgressBar1.Value = 0 Then
            lblErrMessage.Text = csRS485Please_Wait0
            lblErrMessage.Visible = True
            ProgressBar1.Value = 10

        Else
            ProgressBar1.Value = ProgressBar1.Maximum

        End If
        Threading.Thread.Sleep(2200)
        ProgressBar1.Visible = False

        Do_btnSaveToBord_Enabled(False)

        btnSaveToBoard.ForeColor = Color.LightGray
        Exit Sub
    End Sub

End Class
