Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Serial port of the programs (type of m_CommPort). Port N is the file or link "COM" &amp; N in
''' the current folder (a serial device or pseudo-terminal), opened as a FileStream. Reads wait
''' with poll() for what arrives within the timeout, so no read ever blocks; the text of the last
''' read stays in InputStreamString. FT_* are FTDI's D2XX driver calls (FTD2XX.DLL).
''' </summary>
Public Class COMport_DirectUSB

    Public Enum DataParity
        Parity_None = 0
    End Enum

    Public Enum DataStopBit
        StopBit_1 = 1
    End Enum

    Public Declare Function FT_CreateDeviceInfoList Lib "FTD2XX.DLL" (ByRef lpdwNumDevs As Integer) As Integer
    Public Declare Function FT_GetDeviceInfoDetail Lib "FTD2XX.DLL" (ByVal lpdwIndex As Integer, ByRef lpdwFlags As Integer, ByRef lpdwType As Integer, ByRef lpdwID As Integer, ByRef lpdwLocId As Integer, ByRef pcSerialNumber As String, ByRef pcDescription As String, ByRef ftHandle As Integer) As Integer

    <StructLayout(LayoutKind.Sequential)> Private Structure PollFd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure
    Private Declare Function poll Lib "libc" (ByRef fds As PollFd, ByVal nfds As UInteger, ByVal timeout As Integer) As Integer

    Private Const cNotOpen As String = "Please initialize and open port before using this method"
    Private Const cReadTimeout As Integer = 300  ' ms allowed for the first character of a reply
    Private Const cReadGap As Integer = 50       ' ms of silence that ends a reply
    Private Const POLLIN As Short = 1

    Private Shared ReadOnly mEncoding As Encoding = Encoding.GetEncoding(28591)   ' one byte per character
    Private mStream As FileStream
    Private mPending As New StringBuilder
    Private mBaudRate, mDataBits, mBufferSize As Integer
    Private mParity As DataParity
    Private mStopBit As DataStopBit

    Public Port As Integer
    Public sPortType As String = "COM"
    Public SerialNumber As String
    Public InputStreamString As String = ""

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens port "COM" &amp; port. The line settings are kept; a pseudo-terminal ignores them.
    ''' </summary>
    Public Sub Open(ByVal Port As Integer, ByVal BaudRate As Integer, ByVal DataBits As Integer, ByVal Parity As DataParity, ByVal StopBit As DataStopBit, ByVal BufferSize As Integer)
        Close()
        Me.Port = Port
        mBaudRate = BaudRate
        mDataBits = DataBits
        mParity = Parity
        mStopBit = StopBit
        mBufferSize = BufferSize
        Try
            mStream = New FileStream("COM" & Port, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Catch ex As Exception
            Throw New ApplicationException("Unable to open COM" & Port & ": " & ex.Message)
        End Try
        mPending.Length = 0
    End Sub

    Public Sub Close()
        If mStream Is Nothing Then Exit Sub
        Try
            mStream.Close()
        Catch
        End Try
        mStream = Nothing
        mPending.Length = 0
    End Sub

    ''' <summary>
    ''' Sends the text and returns the number of characters written.
    ''' </summary>
    Public Function WriteCOM(ByVal Buffer As String) As Integer
        If mStream Is Nothing Then Throw New ApplicationException(cNotOpen)
        Dim abtBuf() As Byte = mEncoding.GetBytes(Buffer)
        Try
            mStream.Write(abtBuf, 0, abtBuf.Length)
            mStream.Flush()
        Catch ex As IOException
            Throw New ApplicationException("Write Error - Bytes Written 0 of " & abtBuf.Length)
        End Try
        Return abtBuf.Length
    End Function

    Public Sub WriteCOM_New(ByVal Buffer As String)
        WriteCOM(Buffer)
    End Sub

    Public Sub Write(ByVal Buffer As String)
        WriteCOM(Buffer)
    End Sub

    Public Function ReadCOM(ByVal MaxChars As Integer) As Integer
        Return Read(MaxChars)
    End Function

    ''' <summary>
    ''' Waits up to cReadTimeout ms for the first character, then takes more until Bytes2Read
    ''' characters are in or the line has been quiet for cReadGap ms. The text goes to
    ''' InputStreamString; characters beyond Bytes2Read wait for the next read.
    ''' </summary>
    Public Function Read(ByVal Bytes2Read As Integer) As Integer
        If mStream Is Nothing Then Throw New ApplicationException(cNotOpen)
        Dim iStart As Integer = Environment.TickCount
        Dim iLast As Integer = iStart
        While mPending.Length < Bytes2Read
            Dim iWait As Integer
            If mPending.Length = 0 Then
                iWait = cReadTimeout - (Environment.TickCount - iStart)
            Else
                iWait = cReadGap - (Environment.TickCount - iLast)
            End If
            If iWait <= 0 OrElse Not Fill(iWait) Then Exit While
            iLast = Environment.TickCount
        End While
        If mPending.Length = 0 Then Throw New ApplicationException("Read Error: Timeout error")
        Dim iCount As Integer = Math.Min(Bytes2Read, mPending.Length)
        InputStreamString = mPending.ToString(0, iCount)
        mPending.Remove(0, iCount)
        Return iCount
    End Function

    ''' <summary>
    ''' Drops unread input, both what is buffered here and what waits in the device.
    ''' InputStreamString keeps the last read.
    ''' </summary>
    Public Sub ClearInputBuffer()
        If mStream IsNot Nothing Then
            While Fill(0)
            End While
        End If
        mPending.Length = 0
    End Sub

    ''' <summary>
    ''' Waits up to iWait ms for input and appends what is there to mPending. False when nothing
    ''' came or the device is gone.
    ''' </summary>
    Private Function Fill(ByVal iWait As Integer) As Boolean
        Dim pfd As PollFd
        pfd.fd = mStream.SafeFileHandle.DangerousGetHandle().ToInt32()
        pfd.events = POLLIN
        If poll(pfd, 1, iWait) <= 0 Then Return False
        Dim abtBuf(4095) As Byte
        Dim n As Integer
        Try
            n = mStream.Read(abtBuf, 0, abtBuf.Length)
        Catch ex As IOException
            Return False
        End Try
        If n <= 0 Then Return False
        mPending.Append(mEncoding.GetString(abtBuf, 0, n))
        Return True
    End Function

End Class
