''' <summary>
''' Shows a small window at the screen's top-left corner with a stack of centred labels, and reports
''' user actions through flags that other code reads. On load, Welcome_Load hides the warning view,
''' Init_Do_Labels sets texts, fonts and fixed bounds, and Do_Labels then replaces those bounds with
''' a computed layout, so the two must run in that order. Once btnOk becomes visible the form
''' switches to a warning view, and clicking it waits on the progress bar before setting
''' Zast_Close_Flag. Clicking the form or LBLClick sets Flag_GoTo_Cont, and closing without having
''' clicked OK calls Do_End_Application.
''' </summary>
Public Class frmWelcome

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set before the wait loop in btnOk_Click, so a close raised while DoEvents pumps messages
    ''' does not call Do_End_Application.
    ''' </summary>
    Dim User_Clicked_OK As Boolean = False
    ''' <summary>
    ''' Friend so that other code can poll it; it is only ever set to True here, by a click on the
    ''' form or on LBLClick.
    ''' </summary>
    Friend Flag_GoTo_Cont As Boolean = False

    Private Sub Form1_Load(ByVal sEnder As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Welcome_Load()
    End Sub

    Private Sub btnOk_Click(ByVal sEnder As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim tickCount As Integer
        Dim timeout As Integer

        ProgressBar1.Visible = True
        tickCount = GetTickCount()
        timeout = 5000
        User_Clicked_OK = True
        ' Busy-waits while still processing messages, ending when the bar reaches its maximum or
        ' when GetTickCount has advanced more than timeout (5000) past the starting reading,
        ' whichever comes first.
        While (ProgressBar1.Value < ProgressBar1.Maximum)
            Me.Text = CStr(ProgressBar1.Value) + "   " + CStr(ProgressBar1.Maximum)
            Application.DoEvents()
            If ((GetTickCount() - tickCount) > timeout) Then Exit While
        End While
        ' Set whether the loop ended on the bar or on the timeout.
        Zast_Close_Flag = True
    End Sub

    Private Sub frmWelcome_Closing(ByVal sEnder As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim fff As Boolean = e.Cancel
        ' Either branch leaves e.Cancel False, so the close always goes ahead; the flag only
        ' decides whether Do_End_Application runs first.
        e.Cancel = User_Clicked_OK
        If (e.Cancel = False) Then
            Do_End_Application()
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' Gives the labels their texts, fonts and fixed sizes and positions; Do_Labels runs right
    ''' after it and overwrites the bounds of every control tagged "LBL" and the tops and lefts of
    ''' the three text labels.
    ''' </summary>
    Public Sub Init_Do_Labels()
        LbLWelcomTo.Text = WLWelcomeTo_Text
        LbL_ELRELIO_WIM.Text = WL_ELRELIO_WIM_Text
        LbLCalib.Text = WLCalibration_Text + "-V1.05"
        LbLAutosize.Text = LbLCalib.Text
        LbL_ELRELIO_WIM.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        LbLCalib.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        LbLAutosize.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        LbLWelcomTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Dim SizeConstWidthOfficialCalible_Text As Integer = 48
        Dim SizeConstWidthWIM_Text As Integer = 48
        Dim SizeConstWidthMibzaTxt As Integer = 125
        Dim SizeWidth_Autosize As Integer = 212
        Dim SizeConstHeightOfficialCalible_Text As Integer = 19
        Dim SizeConstHeightWIM_Text As Integer = 18
        Dim SizeConstHeightMibzaTxt As Integer = 27
        Dim SizeHeight_Autosize As Integer = 26

        Dim TopStartConstOfficialCalible_Text As Integer = 9
        Dim TopStartConstWIM_Text As Integer = 13
        Dim TopConstMibzaTxt As Integer = 81
        Dim TopConstAutosize As Integer = 58

        Dim LeftStartConstOfficialCalible_Text As Integer = 60 + 0
        Dim LeftStartConstWIM_Text As Integer = 60 + 84 + 0
        Dim LeftConstMibzaTxt As Integer = 5
        Dim LeftConstAutosize As Integer = 85

        LbLWelcomTo.Width = SizeConstWidthOfficialCalible_Text
        LbL_ELRELIO_WIM.Width = SizeConstWidthWIM_Text
        LbLCalib.Width = SizeConstWidthMibzaTxt
        LbLAutosize.Width = SizeWidth_Autosize
        LbLWelcomTo.Height = SizeConstHeightOfficialCalible_Text
        LbL_ELRELIO_WIM.Height = SizeConstHeightWIM_Text
        LbLCalib.Height = SizeConstHeightMibzaTxt
        LbLAutosize.Height = SizeHeight_Autosize

        LbLWelcomTo.Top = TopStartConstOfficialCalible_Text
        LbL_ELRELIO_WIM.Top = TopStartConstWIM_Text
        LbLCalib.Top = TopConstMibzaTxt
        LbLAutosize.Top = TopConstAutosize
        LbLWelcomTo.Left = LeftStartConstOfficialCalible_Text
        LbL_ELRELIO_WIM.Left = LeftStartConstWIM_Text
        LbLCalib.Left = LeftConstMibzaTxt
        LbLAutosize.Left = LeftConstAutosize
    End Sub

    ''' <summary>
    ''' Measures each "LBL"-tagged label by copying its text into LbLAutosize, gives all of them the
    ''' largest measured size, then stacks LbLWelcomTo, LbL_ELRELIO_WIM, LbLCalib, LBLClick, LBLFoot
    ''' and ProgressBar1 from top to bottom.
    ''' </summary>
    Public Sub Do_Labels()
        Dim L As Windows.Forms.Control
        Dim MaxWidth As Integer = 0
        Dim MaxHeight As Integer = 0
        Dim AllTxt As Single
        Dim AllTxt_2 As Single
        Dim AEven As Single
        Dim AEven_2 As Single
        Dim Fsize As Single

        For Each L In Me.Controls
            If (L.Tag = "LBL") Then
                ' The four trailing spaces widen the measured text, leaving a margin around each
                ' label.
                LbLAutosize.Text = L.Text + "    "
                Fsize = LbLAutosize.Font.Size
                L.Font = LbLAutosize.Font
                ' MaxHeight is taken from the same label as MaxWidth, and it changes only when a
                ' wider label is found.
                If (MaxWidth < LbLAutosize.Width) Then
                    MaxWidth = LbLAutosize.Width
                    MaxHeight = LbLAutosize.Height
                End If
            End If
        Next
        For Each L In Me.Controls
            If (L.Tag = "LBL") Then
                L.Width = MaxWidth
                L.Height = MaxHeight
            End If
        Next
        AllTxt = 20
        AEven = 20
        ' Puts 30% of the height left over by three rows above the first label; with Height 200
        ' and MaxHeight 26 this gives 0.3 × (200 − 78) = 36.6, which CInt rounds to 37.
        AllTxt = CType((0.3 * (Me.Height - 3 * MaxHeight)), Single)
        ' Centres horizontally; with Width 250 and MaxWidth 212 this gives 0.5 × (250 − 212) = 19.
        AEven = CType((0.5 * (Me.Width - (1) * MaxWidth)), Single)

        LbLWelcomTo.Top = CInt(AllTxt)
        LbL_ELRELIO_WIM.Top = LbLWelcomTo.Top + LbLWelcomTo.Height
        LbLCalib.Top = LbL_ELRELIO_WIM.Top + LbL_ELRELIO_WIM.Height
        LbLCalib.Height = LbLCalib.Height

        LbLWelcomTo.Left = CInt(AEven)
        LbL_ELRELIO_WIM.Left = CInt(AEven)
        LbLCalib.Left = CInt(AEven)
        LBLClick.Left = LbLCalib.Left
        LBLClick.Top = LbLCalib.Top + LbLCalib.Height
        LBLClick.Width = LbLCalib.Width
        LBLClick.Height = CInt(0.99 * LbLCalib.Height)
        LBLFoot.Text = ""
        LBLFoot.Left = LBLClick.Left
        LBLFoot.Top = LBLClick.Top + LBLClick.Height
        LBLFoot.Width = LBLClick.Width
        ' LBLFoot is emptied and sized to a fifth of LBLClick's height, so it serves only as a gap
        ' above the progress bar.
        LBLFoot.Height = CInt(0.2 * LBLClick.Height)
        ProgressBar1.Top = LBLFoot.Top + LBLFoot.Height
        ProgressBar1.Left = LBLFoot.Left
        ProgressBar1.Width = LBLFoot.Width

        AEven_2 = 32
        AllTxt_2 = 8
    End Sub

    ''' <summary>
    ''' Welcome_Load hides btnOk, so this runs only when the button is shown afterwards; it swaps
    ''' the welcome labels for the warning text and moves the progress bar under it.
    ''' </summary>
    Private Sub btnOk_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.VisibleChanged
        If (btnOk.Visible = True) Then
            LbL_ELRELIO_WIM.Visible = False
            LbLWelcomTo.Visible = False
            LbLCalib.Visible = False
            LBLFoot.Visible = False

            LbLWelcome.Text = gsFirst_Warning
            LbLWelcome.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
            LbLWelcome.BackColor = System.Drawing.Color.LightBlue
            LbLWelcome.ForeColor = System.Drawing.Color.Black
            ProgressBar1.Top = LbLWelcome.Top + LbLWelcome.Height
            ProgressBar1.Left = LbLWelcome.Left
            ProgressBar1.Width = LbLWelcome.Width
            LbLWelcome.Visible = True
            ' Repaints at once, so the warning shows before the next message loop pass.
            Me.Refresh()
        End If
    End Sub

    Private Sub frmWelcome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Flag_GoTo_Cont = True
    End Sub

    Private Sub LBLClick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBLClick.Click
        Flag_GoTo_Cont = True
        ' Hiding the label stops its clicks, but Timer1 keeps moving it.
        LBLClick.Visible = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Alternates between two positions one pixel apart: with Left 19 (odd) the label turns
        ' blue and moves to 18, then on the next tick (even) it turns red and moves back to 19.
        If (LBLClick.Left Mod 2 = 0) Then
            LBLClick.Left += 1
            LBLClick.ForeColor = Color.Red
        Else
            LBLClick.ForeColor = Color.Blue
            LBLClick.Left -= 1
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Runs from the Load event; it fixes the window at 250 × 200, which Do_Labels uses for
    ''' centring, so the size must be set before Do_Labels is called.
    ''' </summary>
    Public Sub Welcome_Load()
        Me.Top = 0
        Me.Left = 0
        Me.Height = 200
        Me.Width = 250
        Me.Text = WLWelcomeTo_Text + " " + WL_ELRELIO_WIM_Text + "-" + WLCalibration_Text + "-V1.05"
        LbLWelcome.Visible = False
        ProgressBar1.Visible = False
        btnOk.Visible = False
        LbLAutoSize0.Visible = False
        LbLAutosize.Visible = False

        LbLWelcomTo.Visible = True
        LbL_ELRELIO_WIM.Visible = True
        LbLCalib.Visible = True
        LBLFoot.Visible = True
        LBLClick.Visible = True

        Me.Init_Do_Labels()
        Me.Do_Labels()
    End Sub
End Class
