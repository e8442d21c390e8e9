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

    Public Sub Dispose() Implements IDisposable.Dispose
        Process.Start("kill", mSocat.Id.ToString()).WaitForExit()
        mSocat.WaitForExit(3000)
        File.Delete(mLink)
        File.Delete(LoadFile)
    End Sub

End Class
