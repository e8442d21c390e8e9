Option Strict Off
Option Explicit On

Module mdlTimePerformanceCounter
    '************************************************************************************************
    '  The testing of the time-performance of procedures needs to know a high resolution time to
    'measure the execution time of the individual procedure of the Visual Basic coding.  This timer
    'can be used to measure:
    '       1. Execution time of a procedure.
    '       2. Execution time of a task.
    '       3. Execution time of a Form.
    'To take the current measured value, call TakeTime(i), where i is the index of the
    'measured elapse time points.
    'The 'TakenTime' array defined in this module can store 100 measured values (indexes 1 to 100).
    '************************************************************************************************

    Const ARRAY_SIZE As Short = 100

    Private Declare Function QueryPerformanceCounter Lib "KERNEL32" (ByRef lpPerformanceCount As Int64) As Integer
    Private Declare Function QueryPerformanceFrequency Lib "KERNEL32" (ByRef lpPerformanceFrequency As Int64) As Integer

    Public TakenTime(100) As Double
    Dim lngFreq As Int64

    Function TakeTime(ByRef TakeTimeIndex As Short) As Double
        Dim tbuf As Int64

        ' Get processor frequency first.  Note:  This is done only once for a time.
        If lngFreq = 0 AndAlso QueryPerformanceFrequency(lngFreq) = 0 Then
            ' The frequency stays 0 on failure, so the next call queries it again.
            TakeTime = 0
        Else
            QueryPerformanceCounter(tbuf)
            ' Ticks divided by ticks per second give seconds, e.g. 5,000,000 ticks at 10,000,000
            ' Hz is 0.5 s; only the difference between two readings is meaningful.
            TakeTime = tbuf / lngFreq
        End If

        ' An index outside 1 to 100 still returns the time but stores nothing; element 0 is never
        ' written.
        If TakeTimeIndex >= 1 And TakeTimeIndex <= ARRAY_SIZE Then TakenTime(TakeTimeIndex) = TakeTime

    End Function
End Module
