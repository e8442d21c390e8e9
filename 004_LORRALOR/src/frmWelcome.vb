' Shows a welcome screen whose label jiggles and changes colour on each Timer1 tick, while
' TimerCounter counts the ticks. Clicking the form, or clicking the label after more than three
' ticks, sets Flag_GoTo_Cont. btnOk_Click sets User_Clicked_OK, which decides whether closing the
' form ends the whole application.
Imports LanroBex
Imports SDMan.XML

Partial Public Class frmWelcome
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call


    End Sub

    ''' <summary>
    ''' Stays False unless btnOk_Click runs; the Closing handler reads it.
    ''' </summary>
    Dim User_Clicked_OK As Boolean = False
    Friend Flag_GoTo_Cont As Boolean = False
    ''' <summary>
    ''' Label clicks count only once this exceeds 3.
    ''' </summary>
    Friend TimerCounter As Integer = 0

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TimerCounter += 1

        ' Parity flips each tick: Left 10 (even) becomes 11 in red, then 11 becomes 10 in blue.
        If LBLClick.Left Mod 2 = 0 Then
            LBLClick.Left += 1
            LBLClick.ForeColor = Color.Red
        Else

            LBLClick.ForeColor = Color.Blue
            LBLClick.Left -= 1
        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        zast.Top = 0
        zast.Left = 0
        LBLClick.Text = WaitPlease_
    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ProgressBar1.Visible = True
        Dim TickCount_ As Integer = GetTickCount()
        Dim MaxWaitSeconds As Integer = 5000
        User_Clicked_OK = True
        ' Pumps messages until the progress bar is full or GetTickCount has moved more than 5000
        ' past the start.
        While ProgressBar1.Value < ProgressBar1.Maximum
            System.Windows.Forms.Application.DoEvents()

            If GetTickCount() - TickCount_ > MaxWaitSeconds Then
                Exit While

            End If


        End While
        Zast_Close_Flag = True


    End Sub

    Private Sub frmWelcome_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim iiii As Boolean = e.Cancel
        ' Without OK, End stops the whole application; otherwise cancel is cleared and only this
        ' form closes.
        e.Cancel = User_Clicked_OK

        If e.Cancel = False Then
            End
        Else
            e.Cancel = False
        End If

    End Sub
    Private Sub LBLClick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBLClick.Click
        If TimerCounter > 3 Then
            Flag_GoTo_Cont = True
        End If

    End Sub

    Private Sub frmWelcome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Flag_GoTo_Cont = True

    End Sub

    Private Sub LBLClick_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBLClick.TextChanged
        Dim mm As Integer = 0
    End Sub

    Private Sub LBLClick_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LBLClick.MouseDown
        If TimerCounter > 3 Then Flag_GoTo_Cont = True

    End Sub

    Private Sub btnSaveToBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Flag_GoTo_Cont = True

    End Sub
End Class
