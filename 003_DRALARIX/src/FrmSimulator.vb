Imports System.ComponentModel
Public Class FrmSimulator
    Inherits System.Windows.Forms.Form
    Private TimerCounter = 0

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


    ''' <summary>
    ''' Cancelling the close and hiding keeps this instance and its typed values alive, so showing
    ''' it again reuses the same form.
    ''' </summary>
    Private Sub FrmSimulator_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = True
        Me.Hide()
    End Sub

    Private Sub FrmSimulator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
        ' This replaces the designer's 1000 ms interval for every tick after load.
        Timer1.Interval = 111
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    End Sub

    Private Sub btmSaveToBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSaveToBoard.Click
        ' The write comes before the read-back, so the read follows the save just made. The main
        ' loop pauses meanwhile: the waits of the writes let its timer run.
        CType(Master_M_Form, A2d_Weight).TimerMainLoop.Enabled = False
        Master_M_Form.Write_Simulator_Parameters()
        Master_M_Form.Read_Simulator_Parameters()
        CType(Master_M_Form, A2d_Weight).TimerMainLoop.Enabled = True

    End Sub

    Private Sub txtRight_Weight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRight_Weight.TextChanged
        Dim s = 0
    End Sub
End Class
