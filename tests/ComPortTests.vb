Imports Xunit
Imports LORRALOR

''' <summary>
''' The controller link: COMport_DirectUSB against the controller stand-in behind a pty.
''' </summary>
Public Class ComPortTests

    ''' <summary>
    ''' Clearing the input buffer first keeps leftover bytes from an earlier reply out of this
    ''' answer. The request is then written, and ReadCOM gets max as its bound. The result is
    ''' whatever has collected in InputStreamString.
    ''' </summary>
    Private Shared Function Ask(ByVal port As COMport_DirectUSB, ByVal request As String, ByVal max As Integer) As String
        port.ClearInputBuffer()
        port.WriteCOM(request)
        port.ReadCOM(max)
        Return port.InputStreamString
    End Function

    <Fact>
    Public Sub Version_and_register_round_trip_through_the_port()
        Using link As New ControllerLink(41, "--type", "3")
            Dim port As New COMport_DirectUSB()
            ' Port number 41 is the COM41 link that ControllerLink(41) has just created.
            port.Open(41, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            Assert.StartsWith("LCIC-4CH-V3.", Ask(port, "V", 20))
            ' A register write takes two steps. "W1042" is echoed as the register number, and the
            ' value follows on its own line. Reading the register back gives the number and the
            ' value in exponent form: 37.5 comes back as 3.750000e+01.
            Assert.Equal("1042" & vbCr, Ask(port, "W1042" & vbCr, 25))
            Assert.Contains("OK", Ask(port, "37.5" & vbCr, 25))
            Assert.Equal("1042 3.750000e+01" & vbCr, Ask(port, "R1042" & vbCr, 29))
            port.Close()
        End Using
    End Sub

    <Fact>
    Public Sub A_silent_line_times_out_and_a_closed_port_refuses()
        Dim port As New COMport_DirectUSB()
        ' A port that has never been opened refuses to read, and says so in the message.
        Dim ex As Exception = Record.Exception(Sub() port.ReadCOM(10))
        Assert.Equal("Please initialize and open port before using this method", ex.Message)
        Using link As New ControllerLink(42)
            port.Open(42, 115200, 8, COMport_DirectUSB.DataParity.Parity_None, COMport_DirectUSB.DataStopBit.StopBit_1, 4096)
            ex = Record.Exception(Sub() port.ReadCOM(10))
            Assert.Equal("Read Error: Timeout error", ex.Message)
            port.Close()
        End Using
    End Sub

End Class
