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
    Private ReadOnly mLink As String
    Public ReadOnly LoadFile As String

    Public Sub New(ByVal port As Integer, ByVal ParamArray options() As String)
        mLink = "COM" & port
        LoadFile = Path.GetFullPath("load_" & mLink & ".txt")
        File.WriteAllText(LoadFile, "")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LCIC4CH.exe")
        Dim info As New ProcessStartInfo("socat", "pty,raw,echo=0,ignoreeof,link=" & mLink &
            " ""EXEC:mono " & exe & " --load " & LoadFile & " " & String.Join(" ", options) & """")
        info.UseShellExecute = False
        mSocat = Process.Start(info)
        Dim limit As Date = Now.AddSeconds(10)
        While Not File.Exists(mLink) AndAlso Now < limit
            Thread.Sleep(50)
        End While
        Thread.Sleep(300)
    End Sub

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
    End Sub

End Class
