' Runs the weight correction factor table and a set of smaller main-form tasks.
' Read_CorrectionFactorTableAll pulls the deviation, the table size and up to 10 speed/factor rows
' from the board, using txtWork as a scratch box. It stores them in form-level variables and
' mirrors them into frmCorrFactorTable whenever frm_CorrFactorTable is not Nothing.
' Save_Correction_Factor_table and Save_Default_CFT_Parameters write values back and then call
' Read_CorrectionFactorTableAll, so the screen shows what the board returns. The same pattern of
' command line plus value line serves the FLW defaults. Other members check a library file before
' overwriting it, build and persist the language menu, lay out the FLW view and handle the CTRL
' key toggles.
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System.IO.Ports
Imports System.ComponentModel
Imports ninerays.win.widgets
Imports SDMan


Partial Public Class FrmTORLATOS
    Inherits System.Windows.Forms.Form


#Region "fn Is_Lib_File_Free"
    ''' <summary>
    ''' Returns "" when saving to the library is not checked. It returns the full path when the file
    ''' is absent or the user agrees to replace it, and "-ex3" when the user declines. Any exception
    ''' gives "-ex1" for VB error 75 or "-ex2" for every other error. As a side effect it creates
    ''' the library folder if needed and sets Library_File_name and sFull_Library_File_name.
    ''' </summary>
    Function Is_Lib_File_Free() As String

        Is_Lib_File_Free = ""

        If ChkSave2Library.CheckState = CheckState.Checked Then

            Try
                Library_File_name = txtLibName.Text & ".Lbr"        ' 06_10_09 to allow to write .Lbr file name with dots in the base file name like   81.8 lb. 
                If Directory.Exists(Full_Library_Dir_name) = False Then
                    Directory.CreateDirectory(Full_Library_Dir_name)
                End If

                Dim sFullLibraryName As String = Full_Library_Dir_name & "\" & Library_File_name

                ' The shared full name is set before the existence check, so it holds the path
                ' even when the call later returns "-ex3" or an error code.
                sFull_Library_File_name = sFullLibraryName

                If IO.File.Exists(sFullLibraryName) Then ' 06_12_04 File.Exists
                    Dim LibFileAttr As System.IO.FileAttributes
                    LibFileAttr = System.IO.File.GetAttributes(sFullLibraryName)  ' 06_12_03
                    ' FileAttribute.Normal is 0, so this test is true whenever any attribute bit
                    ' is set, for example read-only or archive. Resetting to Normal clears a
                    ' read-only flag.
                    If LibFileAttr And Not FileAttribute.Normal Then
                        IO.File.SetAttributes(sFullLibraryName, FileAttributes.Normal)
                    End If

                    ' Opening the file and reading its first line, which is then discarded, makes
                    ' a locked or unreadable file raise here. That lands in the Catch before the
                    ' user is ever asked about replacing it.
                    Dim iFileHandle As Integer = FreeFile()
                    FileClose(iFileHandle)
                    FileOpen(iFileHandle, sFullLibraryName, OpenMode.Input, OpenAccess.Default)
                    Dim sLineFromFile As String = ""
                    Try
                        sLineFromFile = LineInput(iFileHandle)
                    Finally
                        FileClose(iFileHandle)
                    End Try

                    ParamLockPW.Update_PW_Timeout()
                    ' The default button is Button2 (No), so pressing Enter declines and the
                    ' function returns "-ex3".
                    Dim inission As DialogResult = MessageBox.Show( _
                    "This Library File already exists" & Chr(13) & "Do you want to replace it?", _
                    CommonMessages.cAttention, MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    ParamLockPW.Update_PW_Timeout()
                    ' The bring-to-front flag is raised only when the Output4 form exists; it is
                    ' set whatever the user answers.
                    If (Not frm_Output4 Is Nothing) Then Flag_frm_Output4_BringToFront = True
                    If inission = Windows.Forms.DialogResult.Yes Then
                        Is_Lib_File_Free = sFullLibraryName
                    Else
                        Is_Lib_File_Free = "-ex3"
                    End If
                Else
                    Is_Lib_File_Free = sFullLibraryName
                End If

            Catch ex As Exception
                Dim ErrNumber As Integer, sErr As String
                ' Inside a Catch, Err is filled from the caught exception, so its Number can be
                ' tested for the access error code.
                ErrNumber = Err.Number
                sErr = Err.Description
                If ErrNumber = 75 Then      ' Access denied
                    Is_Lib_File_Free = "-ex1"
                Else
                    Is_Lib_File_Free = "-ex2"
                End If


            End Try
        End If

    End Function ' 06_12_02 - Microsoft.VisualBasic.FileAttribute.SystemInvalidLocal
#End Region

#Region "fn Do_BaudRateSender()"
    '06_07_20
    '================================
    Sub Do_BaudRateSender() ' 06_07_20
        ' The baud-rate label is left alone for a USB port, but iNewBaudRate always takes the
        ' chosen rate. Text is converted implicitly to the number.
        If LbLShortPortName.Text.IndexOf("USB") < 0 Then
            LbLBaudRate.Text = BaudRateSender.Text
        End If
        iNewBaudRate = BaudRateSender.Text
        ' The order matters: first every rate item is unchecked and enabled, then only the sender
        ' is checked and disabled. Reversing these steps would undo the sender's state, and the
        ' disabled sender means the current rate cannot be picked again.
        MenuBR_Checked(False)       'NOv 9, 2011
        MenuBR_Enabled(True)        'NOv 9, 2011
        BaudRateSender.Checked = True    ' 06_09_22    ' There is some bug - some BaudRate must be always Checked
        BaudRateSender.Enabled = False     ' 06_09_22    'NOv 9, 2011 

    End Sub


#End Region ' 06_07_20

#Region "fn Show_CorrFactorTable()"

    '2009_09_18:
    '----------------------------------

    Public Sub Show_CorrFactorTable()

        Try
            ' When the max-speed box is not numeric, the upper speed bound falls back to
            ' cMinSamplingRate. It is set before the table form is created and shown.
            fSpeed_CorFacTab_Max = cMinSamplingRate
            If IsNumeric2(txtMaxSpeed.Text) = True Then
                fSpeed_CorFacTab_Max = CSng(txtMaxSpeed.Text)
            End If

            ' A new table form is created on every call, and the field then refers to the new
            ' instance.
            frm_CorrFactorTable = New frmCorrFactorTable

            frm_CorrFactorTable.Show()
            Show_CorrFactorTable_with_Lang()
            ' The button stays disabled while the table is open. A disabled button passes its
            ' mouse clicks to GrWim_Parameters, and User_clicked_on_button relies on that to bring
            ' the open table to the front.
            btnWeightCorrFactor.Enabled = False
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

#End Region '2009_09_18

#Region "fn Read_CorrectionFactorTable"
    '----------------------------------------------------

    ' 2009_09_22
    '

    '2009_10_05

    Public Sub Read_CorrectionFactorTableAll()  ' 2009_09_22
        ' These clamp the correction factor band derived from the deviation. For example,
        ' deviation 0.1 gives 0.9..1.1, and deviation 0.95 gives a lower bound of 0.05, which is
        ' raised to 0.09999. Deviation 10 gives an upper bound of 11, which is cut to 10.00001.
        Dim fDev_MIN As Single = 0.09999F
        Dim fDev_MAX As Single = 10.00001F

        Dim fSpeed_CorFacTab_Min As Single = 0.9F

        Dim bFrmCorrFactTable_is_Nothing As Boolean
        bFrmCorrFactTable_is_Nothing = (frm_CorrFactorTable Is Nothing)

        Try
            ' The deviation is read with format "0.000". txtWork's BackColor after the read is
            ' copied to the table form's box, so both show the same read status.
            Read_LCIC_WIM_TXTBOX(getiAddr2(iA_CFT_DEVIA), txtWork, f_CFT_DEVIA, cD_CFT_DEVIA, "0.000")
            ' A zero or negative deviation is replaced by 0.1, the same value
            ' Save_Default_CFT_Parameters writes.
            If f_CFT_DEVIA <= 0.0F Then f_CFT_DEVIA = 0.1F
            gf_CFT_DEVIA = f_CFT_DEVIA
            ' These assignments go to the form-level bounds, not to the same-named locals declared
            ' in Read_CorrectionFactorTable.
            fCorrFact_CorFacTab_Min = 1.0F - f_CFT_DEVIA
            fCorrFact_CorFacTab_Max = 1.0F + f_CFT_DEVIA

            ' Do Check for limits
            If fCorrFact_CorFacTab_Min < fDev_MIN Then fCorrFact_CorFacTab_Min = fDev_MIN
            If fCorrFact_CorFacTab_Max > fDev_MAX Then fCorrFact_CorFacTab_Max = fDev_MAX

            If bFrmCorrFactTable_is_Nothing = False Then
                frm_CorrFactorTable.txtDEVIA.Text = f_CFT_DEVIA
                frm_CorrFactorTable.txtDEVIA.BackColor = txtWork.BackColor
            End If

            Read_LCIC_WIM_TXTBOX(getiAddr2(iA_CFT_TableSize), txtWork, i_CFT_TableSize, "0", "0")

            iCFT_SIZE = i_CFT_TableSize

            Dim sBtnName As String = ""
            sBtnName = Messages.csBtnCFT_Name1 & vbLf & vbCr & Messages.csBtnCFT_Name2
            ' The "XXXXX" placeholder in the caption becomes the table size, so size 4 puts "4"
            ' into the button text.
            sBtnName = sBtnName.Replace("XXXXX", CStr(iCFT_SIZE))

            btnWeightCorrFactor.Text = sBtnName

            If bFrmCorrFactTable_is_Nothing = False Then
                frm_CorrFactorTable.txtTableSize.Text = i_CFT_TableSize
                frm_CorrFactorTable.txtTableSize.BackColor = txtWork.BackColor
            End If

            Dim sMEter As String = ""
            Dim sTooltip As String = ""
            ' For sizes 1..10 all 10 rows are read, not just the first i_CFT_TableSize; a size of
            ' 4 still fetches rows 5..10. A size of 0 or above 10 reads no rows and selects the
            ' other tooltip text.
            If i_CFT_TableSize > 0 And i_CFT_TableSize <= 10 Then
                sMEter = TooltipsSettings.TipWgtCorrFactor2a.Replace("XXXXX", CStr(i_CFT_TableSize))
                Read_CorrectionFactorTable(1, 10)
            Else
                sMEter = TooltipsSettings.TipWgtCorrFactor2b
            End If

            sTooltip = TooltipsSettings.TipWgtCorrFactor1 & vbLf & vbCr & sMEter

            toolTip1.SetToolTip(btnWeightCorrFactor, sTooltip)

        Catch ex As Exception
            System.Diagnostics.Debugger.Break()

        End Try

    End Sub

    ''' <summary>
    ''' Reads rows iStartIndex..iEndIndex, which are 1-based, into the speed and factor arrays. Row
    ''' i of each array sits at base + 2*(i-1), so with a base of 100 row 3 is at 104. Both arrays
    ''' need an upper bound of at least iEndIndex.
    ''' </summary>
    Public Sub Read_CorrectionFactorTable(ByVal iStartIndex As Integer, ByVal iEndIndex As Integer)  '2009_09_22

        Dim fCorrFact_CorFacTab_Min As Single = 0.0999F
        Dim fCorrFact_CorFacTab_Max As Single = 10.0001F

        Dim bFrmCorrFactTable_is_Nothing As Boolean
        bFrmCorrFactTable_is_Nothing = (frm_CorrFactorTable Is Nothing)

        Dim bWasEnabled As Boolean

        Try

            ' While reading, the table form is disabled and "please wait" is shown. The error
            ' label is always set to the opposite of the please-wait label, so it is hidden now
            ' and becomes visible when reading ends.
            If bFrmCorrFactTable_is_Nothing = False Then
                bWasEnabled = frm_CorrFactorTable.Enabled
                frm_CorrFactorTable.Enabled = False
                frm_CorrFactorTable.LbLPleaseWait.Visible = True
                frm_CorrFactorTable.LbLErrMessage.Visible = Not (frm_CorrFactorTable.LbLPleaseWait.Visible)


            End If
            Dim iIndex As Integer
            For iIndex = iStartIndex To iEndIndex
                ' Speeds are kept as whole numbers (format "0").
                Read_LCIC_WIM_TXTBOX(getiAddr2(iA_CFT_Speed_CorFacTab) + 2 * (iIndex - 1), txtWork, CFT_fSpeed_CorFacTab(iIndex), cD_CFT_Speed_CorFacTab, "0")
                If bFrmCorrFactTable_is_Nothing = False Then
                    frm_CorrFactorTable.txt_ArrSpeed(iIndex).Text = CFT_fSpeed_CorFacTab(iIndex).ToString("0")
                    frm_CorrFactorTable.txt_ArrSpeed(iIndex).BackColor = txtWork.BackColor
                End If
                ' Factors are kept with four decimals, so a read of 1 is shown as "1.0000".
                Read_LCIC_WIM_TXTBOX(getiAddr2(iA_CFT_CorrFact_CorFacTab) + 2 * (iIndex - 1), txtWork, CFT_fCorrFact_CorFacTab(iIndex), cD_CFT_CorrFact_CorFacTab, "0.0000")
                If bFrmCorrFactTable_is_Nothing = False Then
                    frm_CorrFactorTable.txt_ArrCorrFactor(iIndex).Text = CFT_fCorrFact_CorFacTab(iIndex).ToString("0.0000")
                    frm_CorrFactorTable.txt_ArrCorrFactor(iIndex).BackColor = txtWork.BackColor
                End If
            Next iIndex
            If bFrmCorrFactTable_is_Nothing = False Then
                ' The earlier Enabled state is restored rather than forced to True, so a form that
                ' was already disabled stays disabled.
                frm_CorrFactorTable.Enabled = bWasEnabled
                frm_CorrFactorTable.LbLPleaseWait.Visible = False
                frm_CorrFactorTable.LbLErrMessage.Visible = Not (frm_CorrFactorTable.LbLPleaseWait.Visible)
            End If
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()

        End Try

    End Sub
#End Region '2009_09_19

#Region " fn Save_Correction_Factor_table "

    Public Sub Save_Correction_Factor_table()
        Dim iTableSize_NEW As Integer
        Dim iIndex As Integer
        Dim sCommand As String

        ' Nothing is saved unless the table form is open, because every value comes from its text
        ' boxes.
        If frm_CorrFactorTable Is Nothing Then Exit Sub

        Try
            ' 2009_10_07 begin
            ' Save TblSSize
            If_Param_is_New_Then_Save_to_Board(frm_CorrFactorTable.txtTableSize, i_CFT_TableSize, getWAddr(iA_CFT_TableSize))

            ' CInt throws on a non-numeric size; that exception goes to the Catch, and then
            ' neither the rows are written nor the re-read runs.
            iTableSize_NEW = CInt(frm_CorrFactorTable.txtTableSize.Text)
            If (iTableSize_NEW > 0) And (iTableSize_NEW <= 10) Then
                iCFT_SIZE = i_CFT_TableSize
                ' Only rows 1..new size are written; rows above the new size keep their board
                ' values. Each command is "W" plus the row address plus vbCr, for example "W104" &
                ' vbCr for row 3 with base 100.
                For iIndex = 1 To iTableSize_NEW
                    sCommand = "W" & CStr(getiAddr2(iA_CFT_Speed_CorFacTab) + 2 * (iIndex - 1)) & vbCr
                    If_fParam_is_New_Then_Save_to_Board4(frm_CorrFactorTable.txt_ArrSpeed(iIndex), CFT_fSpeed_CorFacTab(iIndex), sCommand, ProgressBar1)
                    sCommand = "W" & CStr(getiAddr2(iA_CFT_CorrFact_CorFacTab) + 2 * (iIndex - 1)) & vbCr
                    If_fParam_is_New_Then_Save_to_Board4(frm_CorrFactorTable.txt_ArrCorrFactor(iIndex), CFT_fCorrFact_CorFacTab(iIndex), sCommand, ProgressBar1)
                Next iIndex
            End If
            ' The re-read refreshes the variables, the button caption and the open form from the
            ' board after writing.
            Read_CorrectionFactorTableAll()
        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub

#End Region   ' Save_Correction_Factor_table

#Region " events "


    Private Sub btnWeightCorrFactor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnWeightCorrFactor.Click
        Dim sMessage As String

        sMessage = CommonMessages.PleaseNote & Chr(10) & Chr(13)
        sMessage = sMessage & "The 'Weight Correction Factors' option is supported " & _
                              "only by controller version V3.119 and up."
        ' The controller version is compared as an integer, so V3.119 appears as 3119. Older
        ' controllers get only the warning.
        If iCard_version_EX < 3119 Then
            MessageBox.Show(sMessage, CommonMessages.cAttention, _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            If Flag_Open_ButtonWCF = True Then
                Show_CorrFactorTable()
            End If
        End If

    End Sub
#End Region  'btnWeightCorrFactor_Click

#Region "Sub Save_Default_CFT_Parameters()"

    ''' <summary>
    ''' Writes factory values: deviation 0.1, table size 0, and for all 10 rows speed 0 and factor
    ''' 1. Each address written is marked in bReadAfterSave_Flag, and the table is re-read at the
    ''' end.
    ''' </summary>
    Public Sub Save_Default_CFT_Parameters()   '2009_09_18

        Dim iTestBoardRAM As Object = 0

        Dim sCommand As String
        Dim iIndex As Integer
        Dim iTableMaxSize As Integer
        Dim iIndex_Array As Integer
        Dim sErrMessage As String

        iTestBoardRAM = 0

        sCommand = cW_CFT_DEVIA
        txtWork.Text = CStr(0.1)
        Write_LCIC_WIM4(getWAddr(iA_CFT_DEVIA) & "0.1" & vbCr, LBLWork, cD_CFT_DEVIA, sErrMessage)
        bReadAfterSave_Flag(getiAddr2(iA_CFT_DEVIA)) = 1

        ' A table size of 0 means Read_CorrectionFactorTableAll will skip reading the rows and
        ' choose the second tooltip.
        Write_LCIC_WIM4(getWAddr(iA_CFT_TableSize) & "0" & vbCr, LBLWork, "0", sErrMessage)
        bReadAfterSave_Flag(getiAddr2(iA_CFT_TableSize)) = 1

        iTableMaxSize = 10
        iCFT_SIZE = i_CFT_TableSize
        iIndex = 1
        ' Do...Loop While checks after the body, so exactly 10 rows are written, for indices 1
        ' through 10.
        Do
            iIndex_Array = getiAddr2(iA_CFT_Speed_CorFacTab)
            sCommand = "W" & CStr(iIndex_Array + 2 * (iIndex - 1)) & vbCr
            txtWork.Text = 0
            Write_LCIC_WIM4(sCommand & txtWork.Text & vbCr, LBLWork, "0", sErrMessage)
            bReadAfterSave_Flag(iIndex_Array + 2 * (iIndex - 1)) = 1
            sCommand = "W" & CStr(getiAddr2(iA_CFT_CorrFact_CorFacTab) + 2 * (iIndex - 1)) & vbCr
            ' Assigning 1.0 to Text stores "1", so the board receives "1" as the factor value.
            txtWork.Text = 1.0
            Write_LCIC_WIM4(sCommand & txtWork.Text & vbCr, LBLWork, "0", sErrMessage)
            bReadAfterSave_Flag(getiAddr2(iA_CFT_CorrFact_CorFacTab) + 2 * (iIndex - 1)) = 1
            iIndex = iIndex + 1
        Loop While iIndex <= 10

        Read_CorrectionFactorTableAll()        '2009_09_19

    End Sub

#End Region ' Save_Default_CFT_Parameters

    Private Sub GrWim_Parameters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrWim_Parameters.Click
        ParamLockPW.Update_PW_Timeout()     ' 2009_10_18
        ' Without a correct parameter password the click is ignored, though the timeout is still
        ' refreshed first.
        If Not ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW Then Exit Sub ' 2009_10_18
        ' A hit on the disabled correction button means the table form is open. That form is
        ' restored from minimized and raised instead of a second one being opened.
        If User_clicked_on_button(btnWeightCorrFactor) = True Then
            If Not (frm_CorrFactorTable Is Nothing) Then
                If frm_CorrFactorTable.WindowState = FormWindowState.Minimized Then
                    frm_CorrFactorTable.WindowState = FormWindowState.Normal
                End If

                frm_CorrFactorTable.BringToFront()
            End If
        End If

    End Sub
#Region " preface of sub Release_Button3( "

    ''' <summary>
    ''' Returns True only for a disabled button whose rectangle contains the last cursor position
    ''' recorded by GrWim_Parameters_MouseMove. Y excludes the bottom edge and X includes the right
    ''' edge, so Top 20 with Height 30 accepts Y 20..49. A miss on a disabled button hides
    ''' lblErrMessage; an enabled button returns False and leaves the label alone.
    ''' </summary>
    Public Function User_clicked_on_button(ByVal btnBTN As System.Windows.Forms.Button) As Boolean


        User_clicked_on_button = False

        'Cursor_Y_CFT - current mouse position,  btnBTN - button
        'If User clicked on this button  - user_clicked_on_button set to true
        If btnBTN.Enabled = False Then
            If Cursor_Y_CFT >= btnBTN.Top And Cursor_Y_CFT < btnBTN.Top + btnBTN.Height Then
                If Cursor_X_CFT >= btnBTN.Left And Cursor_X_CFT <= btnBTN.Left + btnBTN.Width Then
                    User_clicked_on_button = True

                Else : lblErrMessage.Visible = False
                End If
            Else : lblErrMessage.Visible = False
            End If
        End If


    End Function

#End Region ' preface of sub Release_Button3( "

    Private Sub GrWim_Parameters_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GrWim_Parameters.MouseMove

        ' These coordinates are relative to GrWim_Parameters. They are compared against the
        ' button's Left and Top, which are relative to the button's parent.
        Cursor_X_CFT = e.X
        Cursor_Y_CFT = e.Y

    End Sub

#Region " sub Set_Gr_FLW_W_Param( ByVal FLW_Info As String)"
    '============================================

    Sub Set_Gr_FLW_W_Param( _
                            ByVal FLW_Info As String)

        GrNewWimParam.Visible = False
        GrParameters.Visible = False
        FraFillingDefinition.Visible = False

        ' The information button takes exactly the position and size of GrTimeout.
        btnLiW_Information.Top = GrTimeout.Top
        btnLiW_Information.Left = GrTimeout.Left
        btnLiW_Information.Text = FLW_Info
        btnLiW_Information.Width = GrTimeout.Width
        btnLiW_Information.Height = GrTimeout.Height

        Gr_Start_End_Mode.Visible = False ' 2008_02_28
        btnLiW_Information.Visible = True
        Dim s As String = Me.Text
        ' This shortens the window title; if the text is absent, the title is unchanged.
        s = s.Replace("Version LCIC-4CH/", "Ver. ")
        Me.Text = s

        Const cLbLeft As Integer = 3 * 8   '8 - pixels between forms vertical and horzontal frame
        lblErrMessage.Left = cLbLeft

        ' The form is made wide enough to reach the right edge of GrAutoZero plus a 24-pixel
        ' margin. For example, Left 400 and Width 200 give 624, and the label width is then 624 -
        ' 48 - 5 = 571.
        Me.Width = GrAutoZero.Left + GrAutoZero.Width + lblErrMessage.Left
        lblErrMessage.Width = Me.Width - 2 * lblErrMessage.Left - 5
        lblErrMessage.Height = cSR1500_B
        ProgressBar1.Width = lblErrMessage.Width
        ProgressBar1.Left = lblErrMessage.Left
        ' The progress bar sits 50 pixels plus two bar heights above the form's bottom. The error
        ' label is placed above it, leaving one bar height as a gap.
        ProgressBar1.Top = Me.Height - 2 * ProgressBar1.Height - 50
        lblErrMessage.Top = ProgressBar1.Top - ProgressBar1.Height - lblErrMessage.Height

        Flag_Version_APPL = True
    End Sub

#End Region ' Set_Gr_FLW_W_Param

#Region " Save_Default_FLW_Parameters"


    Public Sub Save_Default_FLW_Parameters()  'Jan 15 2007

        Dim sErrMessage As String
        Dim sValue2Write As String

        ' Dosing Time Out
        sValue2Write = "30" & vbCr
        ' Each default is sent as a command line and a value line, each ended with vbCr. The
        ' values are written one after another in this fixed order.
        Write_LCIC_WIM4("W902" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "1" & vbCr
        Write_LCIC_WIM4("W920" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "10" & vbCr
        Write_LCIC_WIM4("W908" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "10" & vbCr
        Write_LCIC_WIM4("W909" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "10" & vbCr
        Write_LCIC_WIM4(cW_AccumulatedDelta & sValue2Write, LBLWork, "0", sErrMessage)
        ' FLW Weight Steadiness Detection
        sValue2Write = "2" & vbCr
        Write_LCIC_WIM4("W913" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "5" & vbCr
        Write_LCIC_WIM4("W914" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "20" & vbCr
        Write_LCIC_WIM4("W915" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "2" & vbCr
        Write_LCIC_WIM4("W917" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "5" & vbCr
        Write_LCIC_WIM4("W918" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "0" & vbCr
        Write_LCIC_WIM4("W911" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "0" & vbCr
        Write_LCIC_WIM4("W912" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "0" & vbCr
        Write_LCIC_WIM4(cW_BlockSize & sValue2Write, LBLWork, "0", sErrMessage)

        sValue2Write = "0" & vbCr
        Write_LCIC_WIM4("W919" & vbCr & sValue2Write, LBLWork, "0", sErrMessage)

        ' The FLW values are read back after all the defaults have been written.
        Read_FLW_Parameters()

    End Sub

#End Region ' Save_Default_FLW_Parameters

    Public Sub Do_txt_enabled_FLW_Mode(ByVal FT As Boolean)

    End Sub

#Region " sub Read_FLW_Parameters "
    Private Sub Read_FLW_Parameters()


    End Sub

#End Region   ' Read_FLW_Parameters

#Region " Switch_T_Mode_Interface "
    Private Sub Switch_T_Mode_Interface()
        Dim bFlag_Remove_RB_Starts_by_PC As Boolean = True
        ' The layout changes only apply to controller versions from 3120 up to cSR4000, and only
        ' after the form has been activated.
        If (iCard_version_EX < 3120) Or _
            (iCard_version_EX > cSR4000) _
        Then Exit Sub
        If Not Activated_form_Flag Then Exit Sub

        ChkWiMmodeStartByReset.Left = Gr_Start_End_Mode.Left + 10
        ChkWiMmodeStartByReset.Text = Messages.ChkWiMmodeStartByReset_Txt

        RB_Starts_by_PC.Text = Messages.RB_Starts_by_PC_Txt1
        ' With setting 1 the radio text is replaced. If that radio is also unchecked, the Input3
        ' status box and its label are hidden; in every other case both stay visible.
        If i_WiMStartByReSet_PC = 1 Then
            RB_Starts_by_PC.Text = Messages.RB_Starts_by_PC_Txt2
            If RB_Starts_by_PC.Checked = False Then bFlag_Remove_RB_Starts_by_PC = False
        End If

        cbxInput3xStatus.Visible = bFlag_Remove_RB_Starts_by_PC
        LbLInput3Mode.Visible = bFlag_Remove_RB_Starts_by_PC

        Refresh()

    End Sub
#End Region ' Switch_T_Mode_Interface


#Region " Do_ToolTips_for_Output4()"

    ''' <summary>
    ''' frm_Output4 must exist before this is called, because every line dereferences it.
    ''' </summary>
    Public Sub Do_ToolTips_for_Output4()
        ' 2009_09_23
        Dim sBelo As String
        Dim sDepending As String
        Dim sDelay As String
        sBelo = "(Takes effect only when Auto Zero / Activate is NOT checked)"

        sDepending = "Specify 0 to get Output4 CONSTANTLY ON upon End of Filling"

        sDelay = "After filling is over, wait XXXXX millisecond before picking up the result"
        ' The tooltip embeds the delay as it is currently typed, so "250" yields "wait 250
        ' millisecond".
        sDelay = sDelay.Replace("XXXXX", frm_Output4.txtDelay_before_picking_up_the_Result.Text)

        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtOutput4onAfterEndFiLL, sDepending)
        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtDelay_before_picking_up_the_Result, sDelay)
        frm_Output4.ToolTip1.SetToolTip(frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms, sBelo)

    End Sub

#End Region 'Do_ToolTips_for_Output4()


#Region " CreateItems4LangCMenu"


    Public Sub CreateItems4LangCMenu()
        Dim i As Integer
        Dim iArraySize As Integer
        Dim iiPosition As Integer
        Dim sCaption As String
        Dim mniLang() As MenuItem

        ' One menu item is created for each language folder. When LangDirs is empty the loop does
        ' not run and MenuLang is left unchanged.
        iArraySize = CommonMessages.LangDirs.Length
        For i = 0 To iArraySize - 1
            ' MenuLang grows by one element on each pass, keeping the items already added.
            ReDim Preserve MenuLang(i)
            MenuLang(i) = New MenuItem
            mniLang = New MenuItem() {MenuLang(i)}
            Me.CMLang.MenuItems.AddRange(mniLang)

            MenuLang(i).Index = iiPosition
            iiPosition = iiPosition + 1
            ' The caption is the folder path with sLangDir removed. An entry equal to
            ' sInvalid_Lang becomes a disabled "=====" separator.
            sCaption = CommonMessages.LangDirs(i).Replace(CommonMessages.sLangDir, "")
            If sCaption = CommonMessages.sInvalid_Lang Then
                MenuLang(i).Enabled = False
                MenuLang(i).Text = "====="
            Else
                MenuLang(i).Text = sCaption
            End If
            AddHandler MenuLang(i).Click, AddressOf Select_Lang
        Next i

    End Sub

    ''' <summary>
    ''' Also handles CM_Lang.Click. The sender's text is late-bound, so any sender with Text and
    ''' Checked members works.
    ''' </summary>
    Public Sub Select_Lang(ByVal sender As Object, ByVal e As System.EventArgs) Handles CM_Lang.Click
        Dim sCurrLang As String = ""
        Dim mnLng As MenuItem
        Dim iFile As Integer

        Try
            sCurrLang = sender.Text
            CommonMessages.sLast__Lang = sCurrLang
            ' All items are unchecked and re-enabled, except separators, which stay disabled;
            ' after that only the sender is checked.
            For Each mnLng In MenuLang
                If mnLng.Text = "=====" Then
                    mnLng.Checked = False
                    mnLng.Enabled = False
                Else
                    mnLng.Checked = False
                    mnLng.Enabled = True
                End If
            Next

            sender.Checked = True
            ' Normally is Not defined, so Old will be created
            iFile = FreeFile()


            ' OpenMode.Output creates or truncates the file, so it holds only the latest chosen
            ' language as a single line.
            FileOpen(iFile, CommonMessages.sFull_Path_Lang_txt, OpenMode.Output)
            PrintLine(iFile, sCurrLang)
            FileClose(iFile)

            ' The message appears only when the choice differs from the language the program
            ' started with. Picking the start language again restores its plain tooltip.
            If CommonMessages.sLast__Lang <> CommonMessages.sStart_Lang Then
                ' New language was selected
                MessageBox.Show(CommonMessages.MsgLangChanged, CommonMessages.cAttention, _
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                toolTip_Big.SetToolTip(btnLang, CommonMessages.sLast__Lang & " " & CommonMessages.MsgLangChanged)
            Else
                ' Input Language same
                toolTip_Big.SetToolTip(btnLang, CommonMessages.sStart_Lang)
            End If


        Catch ex As Exception
            System.Diagnostics.Debugger.Break()
        End Try
    End Sub


#End Region ' CreateItems4LangCMenu at System Config Form

#Region " Correct_width(ByRef SmallLabel As Label)"
    Public Sub Correct_width(ByRef SmallLabel As Label)

    End Sub
#End Region 'Correct_width(ByRef SmallLabel As Label)

#Region " CTRL+ I / R/E/S/U/M/E/ / "
    Public Sub Do_CTRL_I()
        Dim sMessage As String
        If btnSuspendResume.Visible = True Then
            If btnSuspendResume.Text = CommonMessages.csResume Then
                sMessage = "The controller is in status " & "'" & CommonMessages.csSuspend & "'" & Chr(13) & Chr(10)
                sMessage = sMessage & "First click " & "'" & CommonMessages.csResume & "'" & Chr(13) & Chr(10)
                sMessage = sMessage & "and then type 'CTRL+I' again." & Chr(13) & Chr(10)
                MessageBox.Show(sMessage, CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                btnSuspendResume.Visible = False
            End If
        Else
            btnSuspendResume.Visible = True
        End If
    End Sub ' 06_06_14 

#End Region '  CTRL+ I   

#Region " CTRL+ B - Do_CTRL_B()"

    Public Sub Do_CTRL_B()

        ' Acts only when the last recorded cursor lies inside GrPortName, with the X range
        ' excluding the width and the Y range including the height. Each press alternates between
        ' showing the baud rate tooltip and clearing it.
        If (0 <= Cursor_Xb) Then
            If (Cursor_Xb < GrPortName.Width) Then
                If (0 <= Cursor_Yb) Then
                    If (Cursor_Yb <= GrPortName.Height) Then
                        If Control_B = True Then
                            toolTip1.SetToolTip(GrPortName, "Baudrate =" & CStr(iBaudRateCur))
                        Else
                            toolTip1.SetToolTip(GrPortName, "")
                        End If
                        Control_B = Not Control_B
                    End If
                End If
            End If
        End If

    End Sub '2006_06_18  CTRL + B

#End Region 'CTRL+ B   Do_CTRL_B()

#Region " CTRL+ M - Do_CTRL_M()"

    Public Sub Do_CTRL_M()


        ' The red background shows the mode; the flag is set and the whole form is disabled.
        Me.BackColor = System.Drawing.Color.Red
        bFlag_toAllowToDoNewMemTest = True
        Me.Enabled = False

    End Sub

#End Region 'CTRL+ M   Do_CTRL_M()

#Region "InitSetingsForm"
    Public Sub InitSetingsForm()

        ' The label is stretched to end 1 pixel before DLED_WGT.
        LbLA2DPoints.Width = DLED_WGT.Left - LbLA2DPoints.Left - 1 '10.06.2016
        toolTip1.SetToolTip(btnSuspendResume, CommonMessages.csClickSuspend2runOtherAppl)
    End Sub
#End Region 'InitSetingsForm()

#Region "btnLang_Click"
    Private Sub btnLang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLang.Click
        Dim MyPoint As Point

        ' The language menu opens at point (1,1) in the button's own coordinates, just inside its
        ' top-left corner.
        MyPoint.X = 1
        MyPoint.Y = 1
        CMLang.Show(btnLang, MyPoint)

    End Sub
#End Region ' btnLang_Click

End Class
