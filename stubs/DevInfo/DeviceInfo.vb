' Stand-in for the Windows device-setup wrapper (DevInfo.DeviceInfo), written for this project.
' It lists the serial ports of this machine: the COM<n> entries (files or links, e.g. socat pty
' links) in the current folder, as Windows' Device Manager would name them; a COM<n> link to a link
' named ADAM-4561... (e.g. COM3 -> ADAM-4561 -> /dev/pts/5) is that RS-485 adapter.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Namespace DevInfo

    Public Class DeviceInfo

        Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal buf() As Byte, ByVal bufsiz As Integer) As Integer

        ''' <summary>
        ''' Puts the name of port number DeviceIndex (0, 1, 2, … in order of COM number) of class
        ''' "Ports" into DeviceName, e.g. "USB Serial Port (COM7)". Returns 0, -2 past the last
        ''' port, -1 on error.
        ''' </summary>
        Public Shared Function EnumerateDevices(ByVal DeviceIndex As UInt32, ByVal ClassName As String, ByVal DeviceName As StringBuilder) As Integer
            Try
                If ClassName <> "Ports" Then Return -1
                Dim ports As New SortedList(Of Integer, String)
                For Each sEntry As String In Directory.GetFileSystemEntries(".", "COM*")
                    Dim sName As String = Path.GetFileName(sEntry)
                    Dim n As Integer
                    If Integer.TryParse(sName.Substring(3), n) AndAlso sName = "COM" & n Then ports(n) = sEntry
                Next
                If DeviceIndex >= ports.Count Then Return -2
                Dim iPort As Integer = ports.Keys(CInt(DeviceIndex))
                Dim sTarget As String = LinkTarget(ports.Values(CInt(DeviceIndex)))
                DeviceName.Length = 0
                If LinkTarget(ports.Values(CInt(DeviceIndex)), 1).Contains("ADAM-4561") Then
                    ' A link through a name of the RS-485 adapter, e.g. COM3 -> ADAM-4561 -> /dev/pts/5.
                    DeviceName.Append("ADAM-4561/4562 USB TO serial Comm Port (COM" & iPort & ")")
                ElseIf sTarget.StartsWith("/dev/pts/") OrElse sTarget.StartsWith("/dev/ttyUSB") OrElse sTarget.StartsWith("/dev/ttyACM") Then
                    DeviceName.Append("USB Serial Port (COM" & iPort & ")")
                Else
                    DeviceName.Append("Communications Port (COM" & iPort & ")")
                End If
                Return 0
            Catch ex As Exception
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Follows a chain of symbolic links to the file it ends at (or iHops links on).
        ''' </summary>
        Private Shared Function LinkTarget(ByVal sPath As String, Optional ByVal iHops As Integer = 20) As String
            sPath = Path.GetFullPath(sPath)
            Dim buf(4095) As Byte
            For i As Integer = 1 To iHops
                Dim n As Integer = readlink(sPath, buf, buf.Length)
                If n <= 0 Then Exit For
                sPath = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(sPath), Encoding.UTF8.GetString(buf, 0, n)))
            Next
            Return sPath
        End Function

    End Class

End Namespace
