' Reads the weight samples in fFastModeWgt (indices 1 to iFastModeWgtSize) and finds their maximum
' and minimum. It sets a threshold at 33% of the maximum and shows all three when the form is
' activated. Pressing OK groups every sample above that threshold into 101 equal-width bands
' running from the threshold to the maximum. It then reports the mean of the fullest band as the
' final weight. Init_FastModeWgt must run before Get_table, because the table depends on the
' maximum and threshold it sets.
Partial Public Class FrmLineAlgoritm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public fFastModeWgt_Max As Single
    Public fFastModeWgt_Min As Single
    Public fFastModeWgt_Threshold As Single

    ''' <summary>
    ''' Running sum and sample count for each band, indexed 0 to 100, cleared by every Get_table
    ''' call.
    ''' </summary>
    Dim fWgt_Sum(100) As Single
    Dim fWgt_N(100) As Single


    Private Sub FrmLineAlgoritm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If iFastModeWgtSize > 0 Then
            Init_FastModeWgt()
        Else
            MessageBox.Show("iFastModeWgtSize=0", "iFastModeWgtSize")
        End If
    End Sub
    Public Sub Init_FastModeWgt()
        Dim i As Integer
        'Get Max, Min
        fFastModeWgt_Max = fFastModeWgt(1)
        fFastModeWgt_Min = fFastModeWgt(1)
        ' The first sample seeds both extremes; because of ElseIf, a value that raises the maximum
        ' is not also tested against the minimum.
        For i = 2 To iFastModeWgtSize
            If fFastModeWgt_Max < fFastModeWgt(i) Then
                fFastModeWgt_Max = fFastModeWgt(i)
            ElseIf fFastModeWgt_Min > fFastModeWgt(i) Then
                fFastModeWgt_Min = fFastModeWgt(i)
            End If
        Next i
        'Get threshold
        fFastModeWgt_Threshold = 0.33 * fFastModeWgt_Max
        txtMax.Text = CStr(fFastModeWgt_Max)
        txtMin.Text = CStr(fFastModeWgt_Min)
        txtFastWgtThreshold.Text = CStr(fFastModeWgt_Threshold)
    End Sub

    Public Function Get_Wgt_Line(ByVal fMin As Single, _
                                 ByVal fDY As Single, _
                                 ByVal fWgt As Single) As Integer
        Dim iWgt_line As Integer
        ' Assigning to Integer rounds to the nearest band, e.g. fMin 33, fDY 0.67, fWgt 100 gives
        ' 67 / 0.67 = band 100.
        iWgt_line = (fWgt - fMin) / fDY
        Return iWgt_line
    End Function
    Public Sub Get_table()
        Dim i As Integer
        Dim dY As Single
        Dim iWgt_Line As Integer
        Dim iN_max As Integer
        Dim iN_max_Line As Integer
        Try
            dY = (fFastModeWgt_Max - fFastModeWgt_Threshold) / 100

            For i = 0 To 100
                fWgt_Sum(i) = 0
                fWgt_N(i) = 0
            Next i
            iN_max = 0
            iN_max_Line = 0
            For i = 1 To iFastModeWgtSize
                If fFastModeWgt(i) > fFastModeWgt_Threshold Then
                    iWgt_Line = Get_Wgt_Line(fFastModeWgt_Threshold, dY, fFastModeWgt(i))
                    fWgt_Sum(iWgt_Line) = fWgt_Sum(iWgt_Line) + fFastModeWgt(i)
                    fWgt_N(iWgt_Line) = fWgt_N(iWgt_Line) + 1
                    ' A band takes the lead only with a strictly higher count, so ties keep the
                    ' band that reached it first.
                    If iN_max < fWgt_N(iWgt_Line) Then
                        iN_max = fWgt_N(iWgt_Line)
                        iN_max_Line = iWgt_Line
                    End If
                End If
            Next i
            ' If no sample exceeds the threshold, iN_max stays 0 and this floating-point division
            ' gives NaN rather than raising an error.
            txtFinalWeight.Text = CStr(fWgt_Sum(iN_max_Line) / iN_max)
        Catch ex As Exception
            DoStop()
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Get_table()
    End Sub
End Class
