Imports System.IO
Imports System.Threading

' The programs share globals (Master_M_Form, the port), so no two tests run at once.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: runs the controller stand-in (stubs/LCIC4CH) behind a pseudo-terminal link
''' COM&lt;n&gt; in the current folder, as socat does for the programs, with a load file the test writes.
''' </summary>
Public NotInheritable Class ControllerLink
    Implements IDisposable

    Private ReadOnly mSocat As Process
    Private ReadOnly mLink, mPty As String
    Public ReadOnly LoadFile As String
    ''' <summary>The port as the port dialog lists it.</summary>
    Public ReadOnly PortName As String
    Private ReadOnly mCards() As String = {}

    ''' <summary>
    ''' With "--bus", "3,7" in the options the stand-in plays those cards behind an RS-485 adapter
    ''' port (COM&lt;n&gt; -&gt; ADAM-4561-COM&lt;n&gt; -&gt; the pty); card a weighs a kg.
    ''' </summary>
    Public Sub New(ByVal port As Integer, ByVal ParamArray options() As String)
        mLink = "COM" & port
        mPty = mLink
        PortName = "USB Serial Port (" & mLink & ")"
        LoadFile = Path.GetFullPath("load_" & mLink & ".txt")
        File.WriteAllText(LoadFile, "")
        Dim iBus As Integer = Array.IndexOf(options, "--bus")
        If iBus >= 0 Then
            mPty = "ADAM-4561-" & mLink
            PortName = "ADAM-4561/4562 USB TO serial Comm Port (" & mLink & ")"
            mCards = options(iBus + 1).Split(","c)
            For Each a As String In mCards
                File.WriteAllText(CardFile(CInt(a)), CStr(100000 + 100 * CInt(a)))
            Next
        End If
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LCIC4CH.exe")
        Dim info As New ProcessStartInfo("socat", "pty,raw,echo=0,ignoreeof,link=" & mPty &
            " ""EXEC:mono " & exe & " --load " & LoadFile & " " & String.Join(" ", options).Replace(",", "\,") & """")
        info.UseShellExecute = False
        mSocat = Process.Start(info)
        Dim limit As Date = Now.AddSeconds(10)
        While Not File.Exists(mPty) AndAlso Now < limit
            Thread.Sleep(50)
        End While
        If mPty <> mLink Then Process.Start("ln", "-sfn " & mPty & " " & mLink).WaitForExit()
        Thread.Sleep(300)
    End Sub

    ''' <summary>The load file of card a of a bus; the card is on the bus while it exists.</summary>
    Public Function CardFile(ByVal a As Integer) As String
        Return Path.ChangeExtension(LoadFile, Nothing) & "_" & a & ".txt"
    End Function

    ''' <summary>
    ''' The user in the RS-485 address window: once addresses are listed, ticks "Defined in
    ''' advance" (all boards are there, the scan ends), then clicks Continue once it is enabled.
    ''' </summary>
    Public Shared Function Address_Window_User() As Windows.Forms.Timer
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim w As LORRALOR.FrmRS485Address = LORRALOR.GlobalConsts.F_SEL_RS485Address
                               If w Is Nothing OrElse Not w.Visible Then Exit Sub
                               If w.LstbxRS485AddressAuto.Items.Count > 0 Then w.chkDefinedInAdvance.Checked = True
                               If w.btnContinue.Enabled Then w.btnContinue.PerformClick()
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Sets the A/D counts of channels 1, 2, ...</summary>
    Public Sub SetLoad(ByVal ParamArray counts() As Integer)
        File.WriteAllLines(LoadFile, Array.ConvertAll(counts, Function(c) c.ToString()))
    End Sub

    ''' <summary>
    ''' Runs one test method in a second xunit process, for jobs that end the program: the test
    ''' method acts when the environment variable is set. Checks the child ended with code 0
    ''' before xunit's summary, and returns what it printed.
    ''' </summary>
    Public Shared Function RunEndingChild(ByVal method As String, ByVal variable As String, ByVal value As String, ByVal runFolder As String) As String
        Dim info As New ProcessStartInfo("mono", """" & Environment.GetCommandLineArgs()(0) & """ """ &
            New Uri(GetType(ControllerLink).Assembly.CodeBase).LocalPath & """ -method " & method)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables(variable) = value
        info.EnvironmentVariables("TMPDIR") = runFolder   ' the child cannot clean up after itself
        Using child As Process = Process.Start(info)
            Dim sOut As String = child.StandardOutput.ReadToEnd()
            child.WaitForExit()
            Xunit.Assert.DoesNotContain("Total:", sOut)   ' it ended before xunit's summary
            Xunit.Assert.Equal(0, child.ExitCode)
            Return sOut
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", mSocat.Id.ToString()).WaitForExit()
        mSocat.WaitForExit(3000)
        File.Delete(mLink)
        File.Delete(LoadFile)
        For Each a As String In mCards
            File.Delete(CardFile(CInt(a)))
        Next
    End Sub

End Class
