Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit
Imports VELNERIO
Imports V = VELNERIO.GlobalConsts
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' The calibration wizard's run for the VELNERIO tests: started as My.Application starts it
''' (OnCreateMainForm, then the main window's first Activated), on the port remembered in
''' "..\LastPortConfig.txt" (or picked in the port dialog), with the controller stand-in behind COM3 in a run folder of its own.
''' A timer plays the user (see User).
''' </summary>
Public MustInherit Class WizardRun
    Implements IDisposable

    Protected Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance
    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    Protected ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "velnerio" & Guid.NewGuid().ToString("N"), "bin")
    Private ReadOnly mWatchdog As New Threading.Timer(Sub(o) Environment.Exit(3), Nothing, 170000, Threading.Timeout.Infinite)
    Protected mLink As ControllerLink
    Private mUser As Timer
    Protected m As frm_LCIC_4CH_CALIB
    ''' <summary>Answers for the next message boxes, in turn, and the texts of the boxes answered.</summary>
    Protected ReadOnly mAnswers As New Queue(Of String)
    Protected ReadOnly mBoxes As New List(Of String)
    ''' <summary>The channel dialog as the user saw it: per channel enabled, date and time.</summary>
    Protected ReadOnly mChannels As New List(Of String)
    Protected mUserChannel As Integer = 1
    ''' <summary>Words for the password window ("|" between words typed in turn), and each typed with whether OK was then enabled.</summary>
    Protected ReadOnly mWords As New Queue(Of String)
    Protected ReadOnly mTyped As New List(Of String)
    ''' <summary>No port is remembered: the user picks the card's port in the port dialog.</summary>
    Protected mAskPort As Boolean

    Public Sub New()
        ' Windows that other programs' tests left open would reach this program's Master_M_Form.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Assembly IsNot GetType(frm_LCIC_4CH_CALIB).Assembly Then f.Dispose()
        Next
        Directory.CreateDirectory(mRun)
        Environment.CurrentDirectory = mRun
        L.Appldir = mRun
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mWatchdog.Dispose()
        If mUser IsNot Nothing Then mUser.Dispose()
        L.MasterForm_Flag = True
        If L.m_CommPort IsNot Nothing Then L.m_CommPort.Close()
        Clean_Up()
        If m IsNot Nothing Then
            m.TimerMainLoop.Enabled = False
            m.TimerPasswordTimeout.Enabled = False
            CType(Field("frm_NonLinearScaleAdjustment"), Form)?.Dispose()
            V.Lib_Calib_Form?.Dispose() : V.Lib_Calib_Form = Nothing
            ' The channel dialog stays: closing it ends the program.
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                If Not TypeOf f Is FrmSelectChannel Then f.Dispose()
            Next
            m.Dispose()
        End If
        If mLink IsNot Nothing Then mLink.Dispose()
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>What a test class leaves to undo besides the run.</summary>
    Protected Overridable Sub Clean_Up()
    End Sub

    ''' <summary>Starts the wizard on a card with the given stand-in options; the user picks mUserChannel.</summary>
    Protected Sub Start_Program(ByVal ParamArray options() As String)
        mLink = New ControllerLink(3, options)
        mLink.SetLoad(100000, 100000, 100000, 100000)
        If Not mAskPort Then PortDialogTests.SaveConfig(mLink.PortName, 115200)
        L.MasterForm_Flag = False : L.iBaudRateCur = 115200 : L.sShortPortName_defined_Flag = False : L.Caption_defined_Flag = False
        L.F_SEL_RS485Address = Nothing : L.iFirstRS485Address = 999 : L.Flag_UserStoppedAddressScanning = False
        L.Zast_Close_Flag = False : V.giCurChan = 1 : L.Full_Library_Dir_name = CurDir() & "\Library"
        LORRALOR.ParamLockPW.iPARAM_LOCK_Status = 0 : LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = False
        Dim app As Object = Activator.CreateInstance(GetType(frm_LCIC_4CH_CALIB).Assembly.GetType("VELNERIO.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", F).Invoke(app, Nothing)
        m = V.Master_M_Form
        User()
        m.Show()
        Assert.True(Until(Function() m.CurStep = 1 AndAlso m.Visible AndAlso m.TimerMainLoop.Enabled, 60000))
    End Sub

    ''' <summary>
    ''' The user: clicks the splash once it waits, the channel's button once the dialog is up, the
    ''' warning's OK, types mWords into the password window (OK when it is enabled, else Cancel),
    ''' and answers message boxes from mAnswers once the window manager has made them active.
    ''' </summary>
    Protected Sub User()
        mUser = New Timer With {.Interval = 100}
        AddHandler mUser.Tick,
            Sub()
                If mAskPort AndAlso L.F_SEL_PRT.Visible Then
                    mAskPort = False
                    L.F_SEL_PRT.ChkFast_Start_Selected_Port.Checked = False
                    L.F_SEL_PRT.Port_LIST.SelectedIndex = L.F_SEL_PRT.Port_LIST.FindStringExact(mLink.PortName)
                    L.F_SEL_PRT.btnStart.PerformClick()
                End If
                If V.zast2.Visible AndAlso V.zast2.LBLClick.Visible Then V.zast2.Flag_GoTo_Cont = True
                Dim dlg As FrmSelectChannel = Application.OpenForms.OfType(Of FrmSelectChannel)().FirstOrDefault(Function(f) f.Visible)
                If dlg IsNot Nothing AndAlso dlg.btnChannels(mUserChannel) IsNot Nothing Then
                    For k As Integer = 1 To 4
                        mChannels.Add(dlg.GrChannels(k).Enabled & " " & dlg.LbLDate(k).Text & " " & dlg.LbLTime(k).Text)
                    Next
                    dlg.btnChannels(mUserChannel).PerformClick()
                End If
                If V.zast2.btnOk.Visible AndAlso Not L.Zast_Close_Flag Then V.zast2.btnOk.PerformClick()
                Dim pw As LORRALOR.FrmPassword = Application.OpenForms.OfType(Of LORRALOR.FrmPassword)().FirstOrDefault(Function(f) f.Visible)
                If pw IsNot Nothing Then
                    For Each sWord As String In If(mWords.Count > 0, mWords.Dequeue(), "").Split("|"c)
                        pw.txtPassword.Text = sWord
                        mTyped.Add(sWord & " " & pw.btnOK_Password.Enabled)
                    Next
                    If pw.btnOK_Password.Enabled Then pw.btnOK_Password.PerformClick() Else pw.btnCancel.PerformClick()
                End If
                Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible And f.GetType().Name = "MessageBoxForm" And Form.ActiveForm Is f)
                If box IsNot Nothing Then
                    ' A box no answer waits for gets its last button (OK, No or Cancel): the test fails, not hangs.
                    mBoxes.Add(CStr(box.GetType().GetField("msgbox_text", F).GetValue(box)))
                    Dim sButton As String = If(mAnswers.Count > 0, mAnswers.Dequeue(), "")
                    box.Controls.OfType(Of Button)().OrderBy(Function(b) b.Left).Last(Function(b) sButton = "" Or b.Text.Replace("&", "") = sButton).PerformClick()
                End If
            End Sub
        mUser.Start()
    End Sub

    ''' <summary>A wizard window that has not started (no board); the user timer answers its message boxes.</summary>
    Protected Overridable Sub Bare()
        m = New frm_LCIC_4CH_CALIB
        V.zast2 = New frmWelcome
        V.Init_Resolution()
        LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
        User()
    End Sub

    ''' <summary>Lets the program run (its timers tick) until cond holds or ms pass.</summary>
    Protected Shared Function Until(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
        Dim limit As Date = Now.AddMilliseconds(ms)
        While Not cond() AndAlso Now < limit
            L.Delay(20)
        End While
        Return cond()
    End Function

    Protected Function Field(ByVal sName As String) As Object
        Return GetType(frm_LCIC_4CH_CALIB).GetField(sName, F).GetValue(m)
    End Function

    Protected Sub SetField(ByVal sName As String, ByVal value As Object)
        GetType(frm_LCIC_4CH_CALIB).GetField(sName, F).SetValue(m, value)
    End Sub

    Protected Function Invoke(ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return GetType(frm_LCIC_4CH_CALIB).GetMethod(sName, F).Invoke(m, args)
    End Function

    ''' <summary>The user clicks into the wizard's window (where nothing there has the focus) and presses Ctrl and the key of k (a letter or digit).</summary>
    Protected Sub Key(ByVal k As Keys)
        ' Keys go to the active window: a message box just closed may still be it for a moment.
        If Form.ActiveForm IsNot m Then m.Activate() : Until(Function() Form.ActiveForm Is m, 3000)
        If Not m.ContainsFocus Then m.Focus()
        SendKeys.SendWait("^" & LCase(ChrW(k And Keys.KeyCode)))
    End Sub

    Protected Shared Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", F).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Registers of the controller, read as the program reads them, between two passes of its main loop.</summary>
    Protected Function Board(ByVal ParamArray iRegs() As Integer) As String()
        Dim s As String = "", bLoop As Boolean = m.TimerMainLoop.Enabled
        m.TimerMainLoop.Enabled = False
        Board = iRegs.Select(Function(r)
                                 m.Read_LCIC_WIM("R" & r & vbCr, m.LBLWork, "0.######", s, "-1")
                                 Return m.LBLWork.Text
                             End Function).ToArray()
        m.TimerMainLoop.Enabled = bLoop
    End Function

    Protected Function Weight() As String
        Return m.DLED_Weight.Text.Trim()
    End Function

End Class
