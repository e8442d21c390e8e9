Imports System.IO
''' <summary>
''' The car summary window (written for this project): the main form fills its labels at the end
''' of a car, and Save appends the car's record as one tab-separated line to the records file.
''' </summary>
Public Class FrmTruckSummary
    Inherits System.Windows.Forms.Form

    Const cFileCarRecords As String = "..\MonitorData\Car_Records.txt"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ' Closing only hides, so the main form keeps showing the same instance.
    Private Sub FrmTruckSummary_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

    ' Saves once: the main form made ..\MonitorData at start and enables the button again for the next car.
    Private Sub btnSaveData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveData.Click
        File.AppendAllText(cFileCarRecords, String.Join(vbTab, New String() {LbLTrSumID.Text, LbLTrSumDate.Text, _
            LbLTrSumWeight.Text.Trim, LbLTrSumLeft.Text.Trim, LbLTrSumRight.Text.Trim, LbLTrSumSpeed.Text.Trim, LbLTrSumName.Text}) & vbCrLf)
        btnSaveData.Enabled = False
    End Sub
End Class
