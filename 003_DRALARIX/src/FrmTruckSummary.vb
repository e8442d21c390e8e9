Imports System.IO
''' <summary>
''' The car summary window (written for this project): the main form fills its labels at the end
''' of a car, Save appends the car's record as one tab-separated line to the records file, and Print
''' opens the car's report.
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

    ' The car's report opens in a window of its own, which prints it through the print preview.
    Private Sub btnPrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintReport.Click
        Master_M_Form.Open_Print_Report()
    End Sub
End Class
