Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Xunit
Imports TORLATO
Imports L = LORRALOR.GlobalConsts

''' <summary>
''' The rules the jobs rest on, on the settings window as the program's start makes it (not
''' shown), with the controller stand-in behind COM61 in a run folder of its own: the range check
''' of a box and its colours, the reading of a register reply (also "unset"), and the two-step write.
''' </summary>
<Collection("PortDialog")>
Public Class TorlatoRuleTests
    Implements IDisposable

    Private ReadOnly mOldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' The GUID makes the folder unique to each test instance, and Dispose deletes its parent
    ''' rather than "bin" itself, so the whole unique folder goes, with everything written into it.
    ''' </summary>
    Private ReadOnly mRun As String = Path.Combine(Path.GetTempPath(), "torlatorules" & Guid.NewGuid().ToString("N"), "bin")
    Private ReadOnly m As FrmTORLATOS

    ''' <summary>
    ''' The folder is created, made current and put into L.Appldir before the main form exists, so
    ''' the form is built with the run folder as both its current directory and application folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(mRun)
        Environment.CurrentDirectory = mRun
        L.Appldir = mRun
        L.iBaudRateCur = 115200 : L.DecSym = "."
        LORRALOR.ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW = True
        ' The True argument lets Activator use the non-public constructor of MyApplication;
        ' invoking only the protected OnCreateMainForm builds the main form as the program's start
        ' does, without running the application's message loop.
        Dim app As Object = Activator.CreateInstance(GetType(FrmTORLATOS).Assembly.GetType("TORLATO.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        ' The form that OnCreateMainForm has just built is taken from Master_M_Form.
        m = Master_M_Form
        ' Port 61 is the number each ControllerLink in these tests opens, and channel 1 is the
        ' channel the register reads and writes go to.
        m.m_LCICPort = 61 : m.giCurChan = 1
    End Sub

    ''' <summary>
    ''' The port is closed and the windows are disposed before the folder is removed, and the
    ''' current directory is set back first, so the run folder is no longer the working directory
    ''' when it is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        L.m_CommPort.Close()
        TorlatoJobTests.Dispose_Windows()
        Environment.CurrentDirectory = mOldDir
        Directory.Delete(Path.GetDirectoryName(mRun), True)
    End Sub

    ''' <summary>
    ''' The text is set before txt_Test runs, so the private check sees the new value; the check is
    ''' reached by reflection because it is not public, and its Boolean result is passed back.
    ''' </summary>
    Private Function Txt_Test(ByVal box As TextBox, ByVal sText As String, ByVal min As Single, ByVal max As Single) As Boolean
        box.Text = sText
        Return CBool(GetType(FrmTORLATOS).GetMethod("txt_Test", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {box, min, max}))
    End Function

    <Fact>
    Public Sub A_box_out_of_range_or_not_a_number_turns_yellow_on_red_and_locks_the_others()
        ' The upper bound itself passes, so the range is inclusive, and the other boxes stay
        ' enabled.
        Assert.True(Txt_Test(m.txtFilter1, "1000", 2, 1000))
        Assert.True(m.txtThreshold.Enabled)
        ' One past the maximum fails: the box turns yellow on red, the message gives the bounds,
        ' and the other boxes are locked.
        Assert.False(Txt_Test(m.txtFilter1, "1001", 2, 1000))
        Assert.Equal({Color.Yellow, Color.Red}, {m.txtFilter1.BackColor, m.txtFilter1.ForeColor})
        Assert.Equal("Value out of range [2, 1000 ]", m.lblErrMessage.Text)
        Assert.False(m.txtAverZeroTime_ms.Enabled Or m.txtRecoveryTimeout.Enabled)
        Assert.False(Txt_Test(m.txtScaleWidth, "0.05", 0.1, 2.5))
        Assert.Equal("Value out of range [0.1, 2.5 ]", m.lblErrMessage.Text)
        ' Only the first seven characters are kept, and 1234567 still lies outside [2, 1000], so
        ' the check fails.
        Assert.False(Txt_Test(m.txtFilter1, "12345678", 2, 1000))
        Assert.Equal("1234567", m.txtFilter1.Text)
        Assert.False(Txt_Test(m.txtFilter1, "1x", 2, 1000))
        Assert.Equal("Invalid data", m.lblErrMessage.Text)
        ' Back in range: the colours the box had before (StartSender_*) and an empty message.
        StartSender_BackColor = Color.LightGray : StartSender_ForeColor = Color.Black
        ' Only when a value passes again are the StartSender_* colours put back, the message
        ' cleared and the locked boxes enabled again.
        Assert.True(Txt_Test(m.txtFilter1, "2", 2, 1000))
        Assert.Equal({Color.LightGray, Color.Black}, {m.txtFilter1.BackColor, m.txtFilter1.ForeColor})
        Assert.Equal("", m.lblErrMessage.Text)
        Assert.True(m.txtRecoveryTimeout.Enabled)
    End Sub

    <Fact>
    Public Sub A_register_reply_is_shown_in_the_format_and_an_unset_one_gets_its_default_written()
        Using link As New ControllerLink(61, "--type", "3")
            Dim s As String = ""
            ' The reply 5.000000e-01 is 0.5, which the format "0.000" shows as "0.500"; the Tag
            ' holds the name of the colour that the box is given.
            m.Read_LCIC_WIM("R1044" & vbCr, m.txtScaleWidth, "0.000", s, "0.85")   ' "1044 5.000000e-01"
            Assert.Equal({"0.500", "White"}, {m.txtScaleWidth.Text, CStr(m.txtScaleWidth.Tag)})
            Assert.Equal(Color.White, m.txtScaleWidth.BackColor)
            ' A label gets its reply formatted the same way as a text box.
            m.Read_LCIC_WIM("R20" & vbCr, m.LBLWork, "0", s, "3")
            Assert.Equal("105", m.LBLWork.Text)
            ' A reply of -1.797693e+308, the most negative Double, counts as unset: the box shows
            ' the default "1000" and turns yellow.
            m.Read_LCIC_WIM("R1101" & vbCr, m.txtSetpoint1, "0", s, "1000")   ' "1101 -1.797693e+308"
            Assert.Equal(Color.Yellow, m.txtSetpoint1.BackColor)
            Assert.Equal("1000", m.txtSetpoint1.Text)
            ' The box is cleared, so the text after the next read can come only from the board.
            m.txtSetpoint1.Text = ""
            ' The second read gets 1000 rather than the new default "7", which shows that the
            ' first read wrote its default into register 1101.
            m.Read_LCIC_WIM("R1101" & vbCr, m.txtSetpoint1, "0.0", s, "7")
            Assert.Equal("1000.0", m.txtSetpoint1.Text)
            Assert.Equal(Color.White, m.txtSetpoint1.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub A_write_sends_the_address_then_the_value_with_a_point_and_shows_the_echo()
        Dim oldCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Using link As New ControllerLink(61, "--type", "3")
            Dim s As String = ""
            ' The string holds two CR-ended lines, the address and then the value; the echo comes
            ' back through the format "0.0" as "25.0".
            m.Write_LCIC_WIM("W1042" & vbCr & "25" & vbCr, m.txtThreshold, "0.0", s)
            Assert.Equal("25.0", m.txtThreshold.Text)
            Try
                ' Under de-DE with "," as the decimal sign, "0,75" is typed; the later read of
                ' 0.75 shows that the board got the value with a point. The Finally block restores
                ' both settings even if the write throws.
                Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
                L.DecSym = ","
                m.Write_LCIC_WIM("W1044" & vbCr & "0,75" & vbCr, m.txtScaleWidth, "0.000", s)
            Finally
                Thread.CurrentThread.CurrentCulture = oldCulture
                L.DecSym = "."
            End Try
            ' The format "0.###" drops trailing zeros, so the echoes read back as "25" and "0.75".
            m.Read_LCIC_WIM("R1042" & vbCr, m.LBLWork, "0.###", s, "-1")
            Assert.Equal("25", m.LBLWork.Text)
            m.Read_LCIC_WIM("R1044" & vbCr, m.LBLWork, "0.###", s, "-1")
            Assert.Equal("0.75", m.LBLWork.Text)
        End Using
    End Sub

End Class
