' Returns the Windows high-resolution performance counter in seconds and, for slot numbers 1 to
' 100, also stores that reading in TakenTime.
Option Strict Off
Option Explicit On
Module mdlTimePerformanceCounter

	Private Const ARRAY_SIZE As Short = 100
	''' <summary>
	''' Counter ticks per second, queried once and cached while nonzero.
	''' </summary>
	Private lngFrequency As Long
	Public TakenTime(ARRAY_SIZE) As Double

	Private Declare Function QueryPerformanceCounter Lib "KERNEL32" (ByRef lpPerformanceCount As Long) As Integer
	Private Declare Function QueryPerformanceFrequency Lib "KERNEL32" (ByRef lpPerformanceFrequency As Long) As Integer

	Public Function TakeTime(ByRef TakeTimeIndex As Short) As Double

		Dim lngTime As Long
		Dim dblTime As Double

		'First, get and save the Frequency of the counter

		If lngFrequency = 0 AndAlso QueryPerformanceFrequency(lngFrequency) = 0 Then
			dblTime = 0
		Else
			Call QueryPerformanceCounter(lngTime)
			' Ticks divided by ticks per second, e.g. 5,000,000 at 10,000,000 gives 0.5 seconds.
			dblTime = lngTime / lngFrequency
		End If

		' Slot 0 is never written; other indexes skip storing.
		If (TakeTimeIndex >= 1) And (TakeTimeIndex <= ARRAY_SIZE) Then
			TakenTime(TakeTimeIndex) = dblTime
		End If

		TakeTime = dblTime

	End Function
End Module
