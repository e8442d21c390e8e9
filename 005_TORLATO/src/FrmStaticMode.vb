''' <summary>
''' A settings window for three stability-check parameters: duration, timeout and deviation limit.
''' Each has a register address, read and write command strings built from it, a valid range and a
''' default. An edit in any of the three boxes is passed, with its range and backing field, to
''' Master_M_Form.Txt_box_Changed, and the master form's error text is then copied here. A timer
''' keeps the save button and error label in step with the master form, and saving is handed to the
''' master form. Closing only hides the window.
''' </summary>
Public Class FrmStaticMode
    Inherits System.Windows.Forms.Form


    '   StaticMode PARAMETERS 
    Public Const cA_Stability_duration_N As String = "359"
    ''' <summary>
    ''' The command is the letter, the address and a carriage return, so the read command is "R359"
    ''' followed by vbCr, and the write command on the next line is "W359" followed by vbCr.
    ''' </summary>
    Public Const cR_Stability_duration_N As String = "R" & cA_Stability_duration_N & vbCr
    Public Const cW_Stability_duration_N As String = "W" & cA_Stability_duration_N & vbCr

    Private Const sTipStability_duration_ms As String = "Duration of a stability check"

    ''' <summary>
    ''' Starts at 0, below the 100 ms minimum, until the text box handler passes it to
    ''' Txt_box_Changed with these limits.
    ''' </summary>
    Public fStability_duration_ms As Single = 0
    Public fStability_duration_min_ms As Single = 100
    Public fStability_duration_max_ms As Single = 2000
    Public Const csStability_duration_def_ms As String = "500" 'ms


    Public Const cA_Stability_timeout_N As String = "360"
    Public Const cR_Stability_timeout_N As String = "R" & cA_Stability_timeout_N & vbCr
    Public Const cW_Stability_timeout_N As String = "W" & cA_Stability_timeout_N & vbCr

    Private Const sTipStability_timeout_ms As String = "Max. time allowed for attempts of stability checks"

    Public fStability_timeout_ms As Single = 0
    Public fStability_timeout_min_ms As Single = 1000
    Public fStability_timeout_max_ms As Single = 20000
    Public Const csStability_timeout_def_ms As String = "5000" 'ms

    Public Const cA_Stability_deviation_N As String = "361"
    Public Const cR_Stability_deviation_N As String = "R" & cA_Stability_deviation_N & vbCr
    Public Const cW_Stability_deviation_N As String = "W" & cA_Stability_deviation_N & vbCr

    Private Const sTipStability_deviation_perc As String = " Max. allowed deviation " & vbCrLf & " 0 = do not check stability "
    ''' <summary>
    ''' Percent, as the default's comment shows; the tooltip states that 0 means stability is not
    ''' checked.
    ''' </summary>
    Public fStability_deviation As Single = 0
    Public fStability_deviation_min As Single = 0
    Public fStability_deviation_max As Single = 50
    Public Const csStability_deviation_def As String = "5" '%

    Private Sub FrmStaticMode_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cancelling the close keeps this form instance alive, so it can be shown again with the
        ' same field values.
        e.Cancel = True
        Me.Visible = False
    End Sub
    ''' <summary>
    ''' Public, so it can also be called outside the Load event; it sets the captions from shared
    ''' strings and attaches the tooltips.
    ''' </summary>
    Public Sub Form_load()
        Try

            Me.ToolTipStatiMode.AutoPopDelay = 5000
            Me.ToolTipStatiMode.InitialDelay = 100
            Me.ToolTipStatiMode.ReshowDelay = 50

            Me.Text = sStaticModeParameters
            GrStaticModeParameters.Text = sStaticModeParameters
            LbLStability_duration_ms.Text = sStability_duration_ms
            LbLStability_timeout_ms.Text = sStability_timeout_ms
            LbLStability_deviation_limit_perc.Text = sStability_deviation_limit_perc

            btnSaveToBoard.Text = sSaveToBoard

            ToolTipStatiMode.SetToolTip(LbLStability_duration_ms, sTipStability_duration_ms)
            ToolTipStatiMode.SetToolTip(LbLStability_timeout_ms, sTipStability_timeout_ms)
            ToolTipStatiMode.SetToolTip(LbLStability_deviation_limit_perc, sTipStability_deviation_perc)
        Catch ex As Exception
            Stop
        End Try
    End Sub

    Private Sub FrmStaticMode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Form_load()
    End Sub

    Private Sub btnSaveToBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToBoard.Click
        ' Saving goes through the master form and only runs while its button is enabled; otherwise
        ' the click does nothing.
        If Master_M_Form.btnSaveToBoard.Enabled Then
            Master_M_Form.btnSaveToBord__Click()

        Else

        End If


    End Sub

    Private Sub txtStability_duration_ms_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStability_duration_ms.TextChanged
        ' The sender is the edited text box, passed with its allowed range and backing field; the
        ' error label then repeats whatever message the master form set.
        Master_M_Form.Txt_box_Changed(sender, fStability_duration_min_ms, fStability_duration_max_ms _
                                      , fStability_duration_ms)
        lblErrMessage.Text = Master_M_Form.lblErrMessage.Text

    End Sub

    Private Sub txtStability_timeout_ms_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStability_timeout_ms.TextChanged
        Master_M_Form.Txt_box_Changed(sender, fStability_timeout_min_ms, fStability_timeout_max_ms _
                                      , fStability_timeout_ms)
        lblErrMessage.Text = Master_M_Form.lblErrMessage.Text

    End Sub

    Private Sub txtStability_deviation_limit_perc_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStability_deviation_limit_perc.TextChanged
        Master_M_Form.Txt_box_Changed(sender, fStability_deviation_min, fStability_deviation_max _
                                      , fStability_deviation)
        lblErrMessage.Text = Master_M_Form.lblErrMessage.Text

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disable the saveToBoard when in "only show" status
        btnSaveToBoard.Enabled = Master_M_Form.btnSaveToBoard.Enabled
        ' The colour is copied along with the text, so this label shows the master form's message
        ' in the same colour.
        lblErrMessage.ForeColor = Master_M_Form.lblErrMessage.ForeColor
        lblErrMessage.Text = Master_M_Form.lblErrMessage.Text
    End Sub
End Class
