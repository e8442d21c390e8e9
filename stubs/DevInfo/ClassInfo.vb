' Stand-in for the Windows device-setup wrapper (DevClasses.ClassInfo), written for this project.
' The only device class known here is "Ports", the serial ports that DevInfo.DeviceInfo lists.
Option Strict Off
Option Explicit On

Imports System.Text

Namespace DevClasses

    Public Class ClassInfo

        ''' <summary>
        ''' Puts class number ClassIndex into ClassName and ClassDescription and tells whether a
        ''' device of it is present. Returns 0, or -2 past the last class.
        ''' </summary>
        Public Shared Function EnumerateClasses(ByVal ClassIndex As UInt32, ByVal ClassName As StringBuilder, ByVal ClassDescription As StringBuilder, ByRef DevicePresent As Boolean) As Integer
            If ClassIndex > 0 Then Return -2
            ClassName.Length = 0
            ClassName.Append("Ports")
            ClassDescription.Length = 0
            ClassDescription.Append("Ports (COM & LPT)")
            DevicePresent = (DevInfo.DeviceInfo.EnumerateDevices(0, "Ports", New StringBuilder) = 0)
            Return 0
        End Function

    End Class

End Namespace
