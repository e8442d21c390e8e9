Option Strict Off
Option Explicit On
Imports System.IO

''' <summary>
''' Globals of the settings program. Names the programs share live in LORRALOR (GlobalConsts,
''' CommonMessages, ParamLockPW); the members below that forward to them exist because the files
''' also write them as GlobalConsts.X. Each shared name is one variable there.
''' </summary>
Public Module GlobalConsts

    Public Const cChar13 As String = vbCr

#Region "Forwarded shared names"
    ''' <summary>The running main window, kept once in LORRALOR.GlobalConsts.</summary>
    Public Property Master_M_Form() As FrmTORLATOS
        Get
            Return CType(LORRALOR.GlobalConsts.Master_M_Form, FrmTORLATOS)
        End Get
        Set(ByVal value As FrmTORLATOS)
            LORRALOR.GlobalConsts.Master_M_Form = value
        End Set
    End Property
    Public ReadOnly Property F_SEL_RS485Address() As FrmRS485Address
        Get
            Return LORRALOR.GlobalConsts.F_SEL_RS485Address
        End Get
    End Property
    Public ReadOnly Property ColUnchecked() As Color
        Get
            Return LORRALOR.GlobalConsts.ColUnchecked
        End Get
    End Property
    Public ReadOnly Property ColChecked_And_Detected() As Color
        Get
            Return LORRALOR.GlobalConsts.ColChecked_And_Detected
        End Get
    End Property
    Public ReadOnly Property ColChecked_And_Not_Detected() As Color
        Get
            Return LORRALOR.GlobalConsts.ColChecked_And_Not_Detected
        End Get
    End Property
    Public Property Full_Library_Dir_name() As String
        Get
            Return LORRALOR.GlobalConsts.Full_Library_Dir_name
        End Get
        Set(ByVal value As String)
            LORRALOR.GlobalConsts.Full_Library_Dir_name = value
        End Set
    End Property
    Public ReadOnly Property ResolutionCalib() As String()
        Get
            Return LORRALOR.GlobalConsts.ResolutionCalib
        End Get
    End Property
    Public ReadOnly Property LastResolutionIndex() As Integer
        Get
            Return LORRALOR.GlobalConsts.LastResolutionIndex
        End Get
    End Property
    Public Function GetTickCount() As Integer
        Return LORRALOR.GlobalConsts.GetTickCount()
    End Function
    Public Function IsNumeric2(ByVal s As String) As Boolean
        Return LORRALOR.GlobalConsts.IsNumeric2(s)
    End Function
    Public Function Library_File_Exists() As Boolean
        Return LORRALOR.GlobalConsts.Library_File_Exists()
    End Function
#End Region

#Region "Windows"
    Public Frm_StaticMode As FrmStaticMode
    Public SetpointForm As frmSetPoints
    Public frm_CorrFactorTable As frmCorrFactorTable
    Public Lib_Settings_Form As Lib_Settings
    ''' <summary>The four output panels of the setpoint window, index 1 to 4.</summary>
    Public OUTSTR(4) As ClsSetPoint
#End Region

#Region "Port, card and start state"
    Public Last_LCIC_Port As Integer
    Public Master_M_Form_Flag As Boolean
    Public AddressChanged_Flag As Boolean
#End Region

#Region "Numbers and editing"
    Public sCurResolutionFormat As String = "0"
    Public Unit_Text As String = ""
    Public gsOriginalValue As String
    Public StartSender_BackColor As Color = Color.White
    Public StartSender_ForeColor As Color = Color.Black
    Public ErrorHiControl As New Control
    Public ErrorLoControl As New Control
    Public Cursor_X, Cursor_Y As Integer
    Public UnReDoCounter As Integer
    Public cData_not_changed As String = "Data not changed"
    Public gsOld_Value As String = "Old value: "
    Public sDefaultValueMessage As String = "Yellow parameters are set by default."
#End Region

#Region "Zero/reset times (ms), correction table, sorting, weights"
    Public fAverZeroTime_ms, fInput3_ZT_ms, fResetInp4Time As Single
    Public fAverZeroTime_ms_min As Single = 0, fAverZeroTime_ms_max As Single = 100000
    Public fInput3_ZT_ms_min As Single = 0, fInput3_ZT_ms_max As Single = 100000
    Public fResetInp4Time_min As Single = 0, fResetInp4Time_max As Single = 100000
    Public CFT_fSpeed_CorFacTab(10), CFT_fCorrFact_CorFacTab(10) As Single
    Public fCorrFact_CorFacTab_Min, fCorrFact_CorFacTab_Max, fSpeed_CorFacTab_Max, gf_CFT_DEVIA As Single
    Public iCFT_SIZE As Integer
    Public RealArraySortRangeSize As Integer
    Public sFileSortOpen As String = "SortFileOpen.txt"
    Public SortingForm_Is_Opened_Flag As Boolean
    Public f_MaxWeight_min, f_MaxWeight_max, f_MinWeight_min, f_MinWeight_max As Single
    Public SaveToBoard_OUTPUT4_Flag As Boolean
#End Region

#Region "Setpoint window"
    Public SPCurrIndex As Integer
    Public SPActive_Flag, SPchecked As Boolean
    Public UserClickedSetPoint_Flag, UserClickedOutputButManualNotSaved_Flag As Boolean
    Public CbxOutputMode_OldText(4) As String
    Public cManual As String = "Manual"
    Public cSetpoint As String = "Setpoint"
    Public iWiMmodeIndication, iOldEnabledSPinWiMmode, iNewEnabledSPinWiMmode As Integer
    Public Flag_Read_Setpoint_parameters, Flag_SP_form_ready, ReadFromBoard_SetPoints_Flag As Boolean
    ''' <summary>Set by the setpoint window's Save; the main loop saves.</summary>
    Public SaveToBoard_SetPoints_Flag As Boolean
    ''' <summary>Output mode of output i at 10i, its setpoint at 11i; both default to 0.</summary>
    Public R_OutputMode() As String = {"", "R101" & cChar13, "R102" & cChar13, "R103" & cChar13, "R104" & cChar13}
    Public W_OutputMode() As String = {"", "W101" & cChar13, "W102" & cChar13, "W103" & cChar13, "W104" & cChar13}
    Public R_Setpoint() As String = {"", "R111" & cChar13, "R112" & cChar13, "R113" & cChar13, "R114" & cChar13}
    Public W_Setpoint() As String = {"", "W111" & cChar13, "W112" & cChar13, "W113" & cChar13, "W114" & cChar13}
    Public D_OutputMode() As String = {"", "0", "0", "0", "0"}
    Public D_Setpoint() As String = {"", "0", "0", "0", "0"}
#End Region

#Region "Languages"
    ''' <summary>One digit for each language file read: 2 messages, 3 tooltips, 4 controls.</summary>
    Public iStart_Lang As String = ""
    Public TipStringNumber As Integer
    Public TipPrevString As String = ""

    ''' <summary>
    ''' Lists the language folders (LORRALOR.CommonMessages) and reads the chosen language from
    ''' sFull_Path_Lang_txt. When that folder is there, the language files are read from it.
    ''' </summary>
    Public Sub Init_Languages()
        Read_Language_Choice()
        For i As Integer = 0 To LangDirs.Length - 1
            If Not (File.Exists(Path.Combine(LangDirs(i), Messages.csApplication_Messages_txt)) And File.Exists(Path.Combine(LangDirs(i), Messages.csApplication_Tooltips_txt)) _
                    And File.Exists(Path.Combine(LangDirs(i), Messages.csApplication_Controls_txt))) Then LangDirs(i) = sLangDir & sInvalid_Lang
        Next
        If Array.IndexOf(LangDirs, sLangDir & sStart_Lang) >= 0 Then
            Messages.sApplication_Messages_txt = sLangDir & sStart_Lang & "\" & Messages.csApplication_Messages_txt
            Messages.sApplication_Tooltips_txt = sLangDir & sStart_Lang & "\" & Messages.csApplication_Tooltips_txt
            Messages.sApplication_Controls_txt = sLangDir & sStart_Lang & "\" & Messages.csApplication_Controls_txt
        End If
    End Sub

    ''' <summary>
    ''' Reads the next entry, a line "name","text", of the language file open as iFileNum. When the
    ''' name is not sName, or the file has ended, sVariable keeps its text and the file counts a
    ''' faulty entry.
    ''' </summary>
    Public Sub Read_1Ref_StringVariable(ByVal iFileNum As Integer, ByRef sVariable As String, ByVal sName As String)
        Dim sKey As String = "", sText As String = ""
        TipStringNumber += 1
        Try
            Input(iFileNum, sKey)
            Input(iFileNum, sText)
        Catch ex As Exception
            sKey = ""
        End Try
        If sKey = sName Then
            sVariable = sText
            TipPrevString = sName
            Exit Sub
        End If
        Select Case Messages.sApplication_ContrMsgTips_txt
            Case Messages.sApplication_Messages_txt : Messages.cApplication_Messages_FailCounter += 1
            Case Messages.sApplication_Tooltips_txt : Messages.cApplication_Tooltips_FailCounter += 1
            Case Else : Messages.cApplication_Controls_FailCounter += 1
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Sends a one-character command at the current baud rate and reads up to 16 characters
    ''' 20 ms later; a numeric reply comes back as "0.000". The port is closed afterwards.
    ''' </summary>
    Public Function Do_High_Speed_LCIC_WIM_Command(ByVal CommandString As String, ByRef ResponseString As String) As Boolean
        Try
            m_CommPort.Close()
            m_CommPort.Open(Master_M_Form.m_LCICPort, iBaudRateCur, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            m_CommPort.WriteCOM(CommandString)
            Delay(20)
            m_CommPort.ReadCOM(16)
            ResponseString = m_CommPort.InputStreamString
            If IsNumeric2(ResponseString) Then ResponseString = Convert.ToSingle(ResponseString, Globalization.CultureInfo.InvariantCulture).ToString("0.000")
            m_CommPort.Close()
            Return True
        Catch ex As Exception
            ResponseString = ""
            m_CommPort.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends "O" (outputs) or "I" (inputs) on the open port: one "0"/"1" for each, the highest first,
    ''' at least four, of which the last four (4 to 1) are returned; anything else gives "".
    ''' </summary>
    Public Function Read_I_O_Status(ByVal I_O As String) As String
        Try
            m_CommPort.WriteCOM(I_O)
            Delay(10)
            Dim n As Integer = m_CommPort.ReadCOM(10)
            Dim s As String = m_CommPort.InputStreamString.Substring(0, n)
            Dim i As Integer = s.IndexOf(vbCr)
            If i >= 0 Then s = s.Substring(0, i)
            If s.Length < 4 OrElse s.Trim("0"c, "1"c) <> "" Then Return ""
            Return s.Substring(s.Length - 4)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Sub DeleteFile(ByVal FileName As String)
        If File.Exists(FileName) Then File.Delete(FileName)
    End Sub

    ''' <summary>True while another program holds the file: the caller then tries again.</summary>
    Public Function Is_file_busy_By_other_Appl(ByVal ex As Exception, ByVal sFile As String) As Boolean
        If TypeOf ex Is IOException AndAlso Not TypeOf ex Is EndOfStreamException AndAlso File.Exists(sFile) Then
            Delay(100)
            Return True
        End If
        Return False
    End Function

    ''' <summary>Asks Messages.gsAreUsureUwant2Exit (ended by s) and returns True on Yes.</summary>
    Public Function gWarningBeforeExit(ByVal frm As Form, ByVal s As String) As Boolean
        Return MessageBox.Show(Messages.gsAreUsureUwant2Exit & s, frm.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes
    End Function

    Public Sub Do_mm_button_Enabled(ByVal btn As NineRays.Win.Widgets.MultimediaButton, ByVal FT As Boolean)
        Do_Button_Enabled(btn, FT)
    End Sub

    Public Sub Do_Button9rays_Enabled(ByVal btn As NineRays.Win.Widgets.MultimediaButton, ByVal FT As Boolean)
        Do_Button_Enabled(btn, FT)
    End Sub

    ''' <summary>Puts the label's bottom on the box's bottom.</summary>
    Public Sub Do_Align_Bottom(ByVal lbl As Control, ByVal txt As Control)
        lbl.Top = txt.Top + txt.Height - lbl.Height
    End Sub

    ''' <summary>
    ''' Ctrl+Q: writes every control of the window with its text to "&lt;window&gt;_Controls.txt",
    ''' in the layout Read_1Ref_StringVariable reads, as a start for a language file.
    ''' </summary>
    Public Sub Controls_Text_Define_Var_forForm(ByVal frm As Form)
        Dim iFile As Integer = FreeFile()
        FileOpen(iFile, frm.Name & "_Controls.txt", OpenMode.Output)
        Dim q As New Queue(Of Control)(New Control() {frm})
        While q.Count > 0
            Dim c As Control = q.Dequeue()
            WriteLine(iFile, c.Name & "_Text", c.Text)
            For Each cc As Control In c.Controls
                q.Enqueue(cc)
            Next
        End While
        FileClose(iFile)
    End Sub

End Module
