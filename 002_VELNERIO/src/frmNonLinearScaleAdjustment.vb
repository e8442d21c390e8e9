Option Strict Off
Option Explicit On

''' <summary>
''' Non-Linear Scale Adjustment of the current channel: a table of up to 8 points of real weights
''' against the card's weights, with the A/D count and the gain of each point, and its graph (the
''' one of Lab). Row 0 is the zero point: the calibration's zero and gain. The gain of point i is
''' the slope from point i - 1, in the unit of the calibration gain (weight = counts x gain x
''' resolution); the card weight of a point is the one the linear calibration gives. The main
''' loop averages a point's A/D count (Flag_AverA2D) and writes the table to the board
''' (Flag_SaveToBoard_NLCParameters, SaveToBoard_NonLinearScaleParameters).
''' </summary>
Public Class frmNonLinearScaleAdjustment
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtTableSizeUser As New TextBox With {.Left = 120, .Top = 8, .Width = 40}
    Friend txtTableSize As New TextBox With {.Left = 300, .Top = 8, .Width = 40, .ReadOnly = True}
    Friend txtNLC_DateYYMMDD As New TextBox With {.Left = 120, .Top = 34, .Width = 70, .ReadOnly = True}
    Friend txtNLC_TimeHHmm As New TextBox With {.Left = 196, .Top = 34, .Width = 50, .ReadOnly = True}
    Friend LbLA2Dpoints(8), LbLGainPoints(8) As Label
    Friend txtWGTreal(8), txtWGTcard(8) As TextBox
    Private btnRead(8) As Button
    Friend WithEvents btnSavetoBoard As New Button With {.Text = "Save to board", .Left = 52, .Width = 110, .Enabled = False}
    Friend WithEvents btnUndo As New Button With {.Text = "Undo", .Left = 170, .Width = 80}
    Friend LbLErrMessage As New Label With {.Left = 8, .Width = 460, .ForeColor = Color.Red}
    Friend LbLStability As New Label With {.Left = 8, .Width = 220}
    Friend LbLStabilityComments As New Label With {.Left = 232, .Width = 236}
    Friend ProgressBar1 As New ProgressBar With {.Left = 8, .Width = 460, .Height = 12}
    Friend ToolTipNLSA As New ToolTip
    Friend WgtPointIndex As Integer
    Friend Flag_No_MsgBoxDuringSave2Board As Boolean
    ''' <summary>The graph of card weights against real weights; its group box stands on this form.</summary>
    Friend Graph As New Lab
    Private Filling As Boolean

    Public Sub New()
        Dim y As Integer, i As Integer, col() As Integer = {8, 52, 136, 220, 304, 412}
        Text = Messages.frmNLC_Adjustment
        Controls.AddRange(New Control() {New Label With {.Text = "Number of points:", .Left = 8, .Top = 11, .Width = 110}, txtTableSizeUser,
                                         New Label With {.Text = "Board table size:", .Left = 190, .Top = 11, .Width = 108}, txtTableSize,
                                         New Label With {.Text = "Last change:", .Left = 8, .Top = 37, .Width = 110}, txtNLC_DateYYMMDD, txtNLC_TimeHHmm})
        For Each s As String In New String() {"Point", "Real weight", "Card weight", "A/D", "Gain"}
            Controls.Add(New Label With {.Text = s, .Left = col(i), .Top = 64, .Width = col(i + 1) - col(i)})
            i += 1
        Next
        For i = 0 To 8
            y = 84 + 26 * i
            txtWGTreal(i) = New TextBox With {.Left = col(1), .Top = y, .Width = 80}
            txtWGTcard(i) = New TextBox With {.Left = col(2), .Top = y, .Width = 80, .ReadOnly = True}
            LbLA2Dpoints(i) = New Label With {.Left = col(3), .Top = y, .Width = 80, .BorderStyle = BorderStyle.FixedSingle, .Text = "0"}
            LbLGainPoints(i) = New Label With {.Left = col(4), .Top = y, .Width = 104, .BorderStyle = BorderStyle.FixedSingle, .Text = "0"}
            btnRead(i) = New Button With {.Text = "Read", .Left = col(5), .Top = y - 1, .Width = 56, .Tag = i, .Visible = i > 0}
            AddHandler txtWGTreal(i).TextChanged, AddressOf txtWGTreal_TextChanged
            AddHandler btnRead(i).Click, AddressOf btnRead_Click
            Controls.AddRange(New Control() {New Label With {.Text = CStr(i), .Left = col(0), .Top = y + 3, .Width = 40},
                                             txtWGTreal(i), txtWGTcard(i), LbLA2Dpoints(i), LbLGainPoints(i), btnRead(i)})
        Next
        txtWGTreal(0).ReadOnly = True
        ToolTipNLSA.SetToolTip(btnRead(1), "Put the real weight of the point on the scale and click 'Read'")
        y = 84 + 26 * 9 + 8
        btnSavetoBoard.Top = y : btnUndo.Top = y
        LbLStability.Top = y + 32 : LbLStabilityComments.Top = y + 32 : LbLErrMessage.Top = y + 56 : ProgressBar1.Top = y + 82
        Controls.AddRange(New Control() {btnSavetoBoard, btnUndo, LbLStability, LbLStabilityComments, LbLErrMessage, ProgressBar1})
        Graph.txtMaxCap_Text = Master_M_Form.txtMaximumLoad.Text
        Graph.sWgtUnit = Master_M_Form.Cbx_Unit.Text
        Graph.Init_Graph_Interface(y + 60)
        Graph.GrGraph.Location = New Point(476, 8)
        Controls.Add(Graph.GrGraph)
        AddHandler Graph.picGraph.Paint, Sub() Graph.Flag_XXXX = True
        AddHandler Disposed, Sub() Graph.Dispose()
        ClientSize = New Size(Graph.GrGraph.Right + 8, Math.Max(y + 100, Graph.GrGraph.Bottom + 8))
    End Sub

    ''' <summary>
    ''' The table as the board holds it (iA2Dpoints, fGainPoints and the size read by
    ''' Read_NLC_TableSize); without a table on the board, point 0 is the board's zero and gain.
    ''' </summary>
    Public Sub Create_Table()
        Dim m As frm_LCIC_4CH_CALIB = Master_M_Form
        Filling = True
        For i As Integer = 0 To 8
            LbLA2Dpoints(i).Text = CStr(m.iA2Dpoints(i))
            LbLGainPoints(i).Text = m.fGainPoints(i).ToString("0.0000000000")
            LbLA2Dpoints(i).BackColor = BackColor
        Next
        If m.NLC_TableSize = 0 Then
            LbLA2Dpoints(0).Text = CStr(CInt(m.LbLZeroA2D_LC.Text))
            LbLGainPoints(0).Text = m.LbLGainStep1Val_Text.ToString("0.0000000000")
        End If
        txtTableSize.Text = CStr(m.NLC_TableSize)
        txtTableSizeUser.Text = CStr(m.NLC_TableSizeUser)
        Filling = False
        ShowWgtReal_WgtCard()
        Do_txtWGT_ALL_Enabled(True)
        LbLErrMessage.Text = ""
        btnSavetoBoard.Enabled = False
        btnSavetoBoard.BackColor = BackColor
    End Sub

    ''' <summary>Number of points the user set, -1 when it is not 0 to 8.</summary>
    Private Function UserSize() As Integer
        If Not IsNumeric2(txtTableSizeUser.Text) Then Return -1
        Dim n As Double = CDbl(txtTableSizeUser.Text)
        If n < 0 Or n > frm_LCIC_4CH_CALIB.ciNLC_TableSizeUser_max Or n <> Math.Floor(n) Then Return -1
        Return CInt(n)
    End Function

    Private Function Res() As Double
        Return CDbl(Master_M_Form.CbxResolution.Text)
    End Function

    Private Function A2D(ByVal i As Integer) As Double
        Return CDbl(LbLA2Dpoints(i).Text)
    End Function

    ''' <summary>The weight the linear calibration (point 0) gives to point i's A/D count.</summary>
    Private Function Card(ByVal i As Integer) As Double
        Return (A2D(i) - A2D(0)) * CDbl(LbLGainPoints(0).Text) * Res()
    End Function

    ''' <summary>
    ''' Real and card weights of the table's points from their A/D counts and gains: the real weight
    ''' of point i is that of point i - 1 plus (A/D(i) - A/D(i - 1)) x gain(i) x resolution. They
    ''' stand as the board's values (fWGT_SPreal, fWGT_SPcard).
    ''' </summary>
    Public Sub ShowWgtReal_WgtCard()
        Dim n As Integer = UserSize(), fReal As Double
        Dim sFormat As String = Master_M_Form.sResolution_Format
        Filling = True
        For i As Integer = 0 To 8
            If i > 0 Then fReal += (A2D(i) - A2D(i - 1)) * CDbl(LbLGainPoints(i).Text) * Res()
            txtWGTreal(i).Text = If(i <= n, fReal.ToString(sFormat), "")
            txtWGTcard(i).Text = If(i <= n, Card(i).ToString(sFormat), "")
            If i <= n Then
                Master_M_Form.fWGT_SPreal(i) = CSng(txtWGTreal(i).Text)
                Master_M_Form.fWGT_SPcard(i) = CSng(txtWGTcard(i).Text)
            End If
        Next
        Filling = False
        UpDateGraph()
    End Sub

    ''' <summary>
    ''' After point i got its A/D count or real weight: its card weight, and the gains of point i
    ''' and of the next point.
    ''' </summary>
    Public Sub Do_WgtPointsGain(ByVal i As Integer)
        Filling = True
        txtWGTcard(i).Text = Card(i).ToString(Master_M_Form.sResolution_Format)
        Filling = False
        For k As Integer = Math.Max(i, 1) To Math.Min(i + 1, Math.Max(UserSize(), 0))
            If IsNumeric2(txtWGTreal(k).Text) And IsNumeric2(txtWGTreal(k - 1).Text) And A2D(k) <> A2D(k - 1) Then
                LbLGainPoints(k).Text = ((CDbl(txtWGTreal(k).Text) - CDbl(txtWGTreal(k - 1).Text)) / ((A2D(k) - A2D(k - 1)) * Res())).ToString("0.0000000000")
            End If
        Next
        btnSavetoBoard.Enabled = True
        btnSavetoBoard.BackColor = Color.Red
        UpDateGraph()
    End Sub

    ''' <summary>The points of the table into Lab's graph; it draws on its next timer tick.</summary>
    Public Sub UpDateGraph()
        For i As Integer = 0 To 8
            Graph.txtWGTreal_(i) = CSng(Val(txtWGTreal(i).Text))
            Graph.txtWGTcard_(i) = CSng(Val(txtWGTcard(i).Text))
        Next
        Graph.sWgtUnit = Master_M_Form.Cbx_Unit.Text
        Graph.txtMaxCap_Text = Master_M_Form.txtMaximumLoad.Text : Graph.txtMaxCap.Text = Graph.txtMaxCap_Text
        ' Markers 0..8 are made afresh with the new weights in their tooltips; the graph shows the
        ' table's ones.
        Graph.txtTableSizeUser.Text = "8"
        Graph.Create_LbLWgtPoints(15)
        Graph.txtTableSizeUser.Text = CStr(Math.Max(UserSize(), 0))
        Graph.Flag_XXXX = True
    End Sub

    Public Sub Do_txtWGT_ALL_Enabled(ByVal FT As Boolean)
        txtTableSizeUser.Enabled = FT
        For i As Integer = 1 To 8
            txtWGTreal(i).Enabled = FT And i <= UserSize()
            btnRead(i).Enabled = FT And i <= UserSize()
        Next
    End Sub

    Private Sub txtTableSizeUser_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTableSizeUser.TextChanged
        Dim n As Integer = UserSize()
        If n < 0 Then
            LbLErrMessage.Text = "The number of points is 0 to " & frm_LCIC_4CH_CALIB.ciNLC_TableSizeUser_max & "."
            Exit Sub
        End If
        LbLErrMessage.Text = ""
        ' The board's table counts the zero point too.
        txtTableSize.Text = If(n = 0, "0", CStr(n + 1))
        Do_txtWGT_ALL_Enabled(True)
        If Filling Then Exit Sub
        btnSavetoBoard.Enabled = True
        btnSavetoBoard.BackColor = Color.Red
        UpDateGraph()
    End Sub

    Private Sub txtWGTreal_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Filling Or Not IsNumeric2(sender.Text) Then Exit Sub
        Do_WgtPointsGain(Array.IndexOf(txtWGTreal, sender))
    End Sub

    ''' <summary>The main loop averages the A/D count of the point for 1 s.</summary>
    Private Sub btnRead_Click(ByVal sender As Object, ByVal e As EventArgs)
        WgtPointIndex = CInt(sender.Tag)
        LbLA2Dpoints(WgtPointIndex).BackColor = Color.LightBlue
        Master_M_Form.Flag_AverA2D = True
    End Sub

    Private Sub btnSavetoBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSavetoBoard.Click
        For i As Integer = 1 To UserSize()
            If Not IsNumeric2(txtWGTreal(i).Text) Or A2D(i) = 0 Then
                LbLErrMessage.Text = "Point " & i & ": enter its real weight and read its A/D count."
                Exit Sub
            End If
        Next
        If Master_M_Form.IsInvalidTangTest() Then Exit Sub
        Flag_No_MsgBoxDuringSave2Board = True
        Do_txtWGT_ALL_Enabled(False)
        btnSavetoBoard.Enabled = False
        Master_M_Form.Flag_SaveToBoard_NLCParameters = True
    End Sub

    Private Sub btnUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUndo.Click
        Create_Table()
    End Sub

    ''' <summary>Closing hides the form: the wizard keeps it for the channel.</summary>
    Private Sub frmNonLinearScaleAdjustment_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        e.Cancel = True
        Hide()
        Master_M_Form.btnNext.Enabled = True
    End Sub

End Class
