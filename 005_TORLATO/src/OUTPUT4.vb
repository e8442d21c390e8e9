' Edits three advanced output-4 timing parameters in a window that is reused rather than closed,
' with each box held between 0 and 10000. Once Master_M_Form.Flag_Before_OUTPUT4_Formload is set,
' each box's TextChanged goes through Txt_box_Changed. That calls txt_Test to validate and colour
' the box, then Are_data_changed, which enables Save on the main window when a box is light grey
' (changed) or yellow (invalid). Invalid input disables editing here, on the main window and on
' SetpointForm until it is corrected, and closing is refused meanwhile. A close only hides the
' window and runs UnDo, which restores the stored values and keeps the typed texts for the
' UnDo/ReDo button.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports TORLATO.GlobalConsts
Imports System.Math

Public Class OUTPUT4
    ' Output4: Advance config. params
    Public Ctrl_InvalidParamControl_OUT4 As Control ' for Master_Form_closing

    ''' <summary>
    ''' Texts the boxes held when UnDo last ran, which ReDo writes back; they stay Nothing until the
    ''' first UnDo, so ReDoComp does nothing before then.
    ''' </summary>
    Dim UnReDelay_before_picking_up_the_Result As String
    Dim UnReOutp4FlashesIfScaleIsEmpty_X_ms As String
    Dim UnReOutput4onAfterEndFiLL As String
    ''' <summary>
    ''' The three parameter boxes, filled in Load; Are_data_changed scans it for the changed or
    ''' invalid background colours.
    ''' </summary>
    Dim Coll_OUT4 As Collection

    ''' <summary>
    ''' Set in Load; once true, a changed value builds its message from the old value instead of
    ''' cData_not_changed.
    ''' </summary>
    Dim sOld_Value_flag As Boolean = False

    ''' <summary>
    ''' While true, FrmOUTPUTS_Closing cancels every close attempt.
    ''' </summary>
    Public Flag_Before_Read_Board_OUT4 As Boolean = False

    ' ************************************ Cut from "START" tab ********************************
    ' 1. OUT4:Output4onAfterEndFiLL (Bit 7)
    Public Const cR_Output4onAfterEndFiLL As String = "R1080" & vbCr
    ''' <summary>
    ''' cD_ is this parameter's default text; the integer field holds the value a box is compared
    ''' against and that UnDo restores.
    ''' </summary>
    Public Const cD_Output4onAfterEndFiLL As String = "3000"
    Public iOutput4onAfterEndFiLL As Integer
    Const iOutput4onAfterEndFiLL_Max = 10000
    Const iOutput4onAfterEndFiLL_Min = 0

    ' 2. OUT4:"Delay before picping the Result" par #309
    Public Const cR_Delay_before_picking_up_the_Result As String = "R309" & vbCr    ' 309
    Public Const cD_Delay_before_picking_up_the_Result As String = "500"
    Public iDelay_before_picking_up_the_Result As Integer
    Const iDelay_before_picking_up_the_Result_Max = 10000
    Const iDelay_before_picking_up_the_Result_Min = 0

    ' 3. OUT4:"Outp4FlashesIfScaleIsEmpty_X_ms"
    Public Const cR_Outp4FlashesIfScaleIsEmpty_X_ms As String = "R1116" & vbCr ' 1116
    Public Const cD_Outp4FlashesIfScaleIsEmpty_X_ms As String = "3000"
    Public iOutp4FlashesIfScaleIsEmpty_X_ms As Integer
    Const iOutp4FlashesIfScaleIsEmpty_X_ms_Max = 10000
    Const iOutp4FlashesIfScaleIsEmpty_X_ms_Min = 0

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub txtOutput4onAfterEndFiLL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutput4onAfterEndFiLL.TextChanged
        ' Text set while this flag is False is neither validated nor coloured.
        If Master_M_Form.Flag_Before_OUTPUT4_Formload = False Then Exit Sub
        ' The stored integer is passed as the old value, so a box whose number differs from it
        ' turns light grey.
        Txt_box_Changed(sender, 0, iOutput4onAfterEndFiLL_Max, iOutput4onAfterEndFiLL)
    End Sub


    Private Sub OUTPUT4_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtDelay_before_picking_up_the_Result_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay_before_picking_up_the_Result.TextChanged
        If Master_M_Form.Flag_Before_OUTPUT4_Formload = False Then Exit Sub
        Txt_box_Changed(sender, 0, iDelay_before_picking_up_the_Result_Max, iDelay_before_picking_up_the_Result)
    End Sub

    Private Sub txtOutp4FlashesIfScaleIsEmpty_X_ms_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutp4FlashesIfScaleIsEmpty_X_ms.TextChanged
        If Master_M_Form.Flag_Before_OUTPUT4_Formload = False Then Exit Sub
        Txt_box_Changed(sender, 0, iOutp4FlashesIfScaleIsEmpty_X_ms_Max, iOutp4FlashesIfScaleIsEmpty_X_ms)
    End Sub

    Private Sub OUTPUT4_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Raised before FrmOUTPUTS_Closing, which sets it back to False on every path it takes.
        Master_M_Form.Flag_User_is_Closing_Output4Form = True
        FrmOUTPUTS_Closing(e)

    End Sub

    ''' <summary>
    ''' Hidden, the window gives the keyboard back to the main window: Create_Output4_Form shows and
    ''' hides it at once, and under Mono its box keeps the focus, or gets it when the window is activated late.
    ''' </summary>
    Private Sub OUTPUT4_Hidden(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged, Me.Activated
        If Not Visible Then Master_M_Form.Activate() : Master_M_Form.Focus()
    End Sub

    Private Sub txtOutput4onAfterEndFiLL_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutput4onAfterEndFiLL.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtOutp4FlashesIfScaleIsEmpty_X_ms_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutp4FlashesIfScaleIsEmpty_X_ms.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    Private Sub txtDelay_before_picking_up_the_Result_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay_before_picking_up_the_Result.GotFocus
        ParamLockPW.Update_PW_Timeout()
    End Sub

    ''' <summary>
    ''' Enables or disables every edit box and the UnDo/ReDo button; txt_Test calls it with False on
    ''' invalid input and with True once a red box is valid again.
    ''' </summary>
    Public Sub Do_txt_enabled(ByVal FT As Boolean)
        txtDelay_before_picking_up_the_Result.Enabled = FT
        txtOutp4FlashesIfScaleIsEmpty_X_ms.Enabled = FT
        txtOutput4onAfterEndFiLL.Enabled = FT

        btnUnReDo.Enabled = FT
        If FT = False Then
            ' Disabling also greys Save; enabling does not turn Save back on, which is left to
            ' Are_data_changed.
            Do_Button9rays_Enabled(Master_M_Form.btnSaveToBoard, False)
        End If

        ' Cascades to the main window and, when it exists, SetpointForm, so one invalid box locks
        ' editing on all of them.
        Master_M_Form.Do_txt_enabled(FT)
        If Not SetpointForm Is Nothing Then
            SetpointForm.Do_txt_enabled(FT)
        End If

    End Sub

    ''' <summary>
    ''' Decides whether the window may go away; the close itself is always cancelled, and on success
    ''' the window is hidden and its edits undone.
    ''' </summary>
    Private Sub FrmOUTPUTS_Closing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' No close while a save to, or read from, the board is running.
        If SaveToBoard_OUTPUT4_Flag Then
            e.Cancel = True
            Master_M_Form.Flag_User_is_Closing_Output4Form = False
            Exit Sub
        End If
        If Flag_Before_Read_Board_OUT4 Then
            e.Cancel = True
            Master_M_Form.Flag_User_is_Closing_Output4Form = False
            Exit Sub
        End If

        ' An invalid or out-of-range message in the label means a box still holds bad data; the
        ' close ends cancelled and the main window is re-enabled so the user can fix it.
        If (lblErrMessage.Text = CommonMessages.csInvalid_Data) Or lblErrMessage.Text.IndexOf(CommonMessages.csValue_out_of_range & " [") >= 0 Then
            e.Cancel = False

            Master_M_Form.BtnOutput4.Enabled = True
            Master_M_Form.Enabled = True
            e.Cancel = True
            Master_M_Form.Flag_User_is_Closing_Output4Form = False

            MessageBox.Show("First correct the invalid parameter please.", CommonMessages.cAttention, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' change: 0000126
        Dim sWarning_Before_Exit As String = Messages.csAreUsureUwant2Exit_XXX.Replace("XXXXX", Messages.sAdvanced)
        Dim sWarning_Before_Exit_With_PleaseNote As String = CommonMessages.PleaseNote & vbCr & Messages.sAreUsure2ExitXXchangedData1 & vbCr & Messages.sAreUsure2ExitXXchangedData1 & vbCr & vbCr & sWarning_Before_Exit
        ' The longer warning, with its note about changed data, is used only when Are_data_changed
        ' reports a change.
        If Are_data_changed() Then
            Messages.gsAreUsureUwant2Exit = sWarning_Before_Exit_With_PleaseNote
        Else
            Messages.gsAreUsureUwant2Exit = sWarning_Before_Exit
        End If


        Master_M_Form.toolTip_Big.SetToolTip(Master_M_Form.BtnOutput4, TooltipsSettings.gsClickToShowAdvanceParameters)
        ' The user declined to leave: keep the window open with its edits.
        If gWarningBeforeExit(Me, "") = False Then
            e.Cancel = True
            Master_M_Form.Flag_User_is_Closing_Output4Form = False
            Exit Sub
        End If
        ' Cancelling and hiding keeps this instance and its boxes for the next time the window is
        ' shown.
        e.Cancel = True
        Master_M_Form.BtnOutput4.Enabled = True
        Master_M_Form.Enabled = True
        ' Hiding before UnDo makes Are_data_changed, reached through TextChanged while the texts
        ' are reset, return at once instead of enabling Save.
        Me.Visible = False
        Master_M_Form.Flag_User_is_Closing_Output4Form = False

        ' Puts the stored values back into the boxes, dropping unsaved edits while keeping them
        ' for ReDo.
        UnDo()


    End Sub

    ''' <summary>
    ''' Validates a box after an edit, colours it, updates the message and refreshes the Save state;
    ''' the result is False only when AddressChanged_Flag is set or txt_Test rejects the text.
    ''' </summary>
    Function Txt_box_Changed(ByVal sender As Object, ByVal Min As Single, ByVal max As Single, ByVal OldValue As Single) As Boolean
        If AddressChanged_Flag Then Exit Function
        Dim sMesage As String
        Dim fNew As String
        Dim f As Single

        ParamLockPW.Update_PW_Timeout()
        ' The Tag sets the colours a box returns to when its value equals the old one; a "Yellow"
        ' box also shows sDefaultValueMessage.
        If sender.Tag Is "Yellow" Then
            StartSender_BackColor = Color.Yellow
            StartSender_ForeColor = Color.Red
            lblErrMessage.Text = sDefaultValueMessage
            lblErrMessage.Visible = True
        ElseIf sender.Tag Is "White" Then
            StartSender_BackColor = Color.White
            StartSender_ForeColor = Color.Black
        End If

INVALID_DATA1:

        If txt_Test(sender, Min, max) = False Then
            ' error definition was done  at function txt_Test
            Txt_box_Changed = False
        Else
            ' When error step into a default value
            fNew = sender.text
            If fNew = "" Then GoTo INVALID_DATA1

            ' No error occurred
            f = Convert.ToSingle(fNew)

            ' Data Changed
            ' Enable "Save data to board"
            ' ("Updating a value is saved at Board's memory - saved when hit save
            If f <> OldValue Then
                ' For example, 750 against a stored 500 turns the box light grey, the colour
                ' Are_data_changed counts as changed; typing 500 again restores the start colours.
                sender.backcolor = Color.LightGray
                sender.Forecolor = Color.Black
                Txt_box_Changed = True
                If sOld_Value_flag = True Then
                    sMesage = gsOld_Value & OldValue
                Else
                    sMesage = cData_not_changed
                End If
            Else
                sMesage = cData_not_changed
                Txt_box_Changed = False
                sender.backcolor = StartSender_BackColor
                sender.Forecolor = StartSender_ForeColor
            End If

            ' Runs after the colours are set, because it decides from them whether Save is
            ' enabled.
            Are_data_changed()
            ErrorLoControl.ForeColor = Color.Black
            ErrorHiControl.ForeColor = Color.Black
            Txt_box_Changed = True
        End If

        ' txt_Test may have disabled every box; with this flag set, the edited box is enabled and
        ' focused again so it can still be corrected.
        If ParamLockPW.Flag_Read_Board_With_Disabled = True Then
            sender.Enabled = True
            sender.Focus()
        End If

    End Function

    Private Sub OUTPUT4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        sOld_Value_flag = True

        Create_Coll_OUT4()


        ' Starts the window off-screen.
        Me.Left = -777

        btnUnReDo.Enabled = False
    End Sub
    ''' <summary>
    ''' Checks that the box holds a number within min to max; on failure it paints the box red on
    ''' yellow, shows the reason in the label and tooltip, records the box and disables editing.
    ''' </summary>
    Private Function txt_Test(ByVal txtBox As TextBox, ByVal min As Single, ByVal max As Single) As Boolean

        ' Any checked edit makes UnDo available and resets the button to its UnDo state.
        UnReDoCounter += 1
        If UnReDoCounter > 0 Then
            btnUnReDo.Enabled = True
            btnUnReDo.Text = "UnDo"
        End If

        Dim smin As String
        Dim smax As String
        Dim f As Single
        Dim Fmax As Single

        ' Whole bounds are printed without decimals, e.g. 10000 gives "10000".
        If min = Int(min) Then
            smin = min.ToString("0")
        Else
            smin = min
        End If
        If max = Int(max) Then
            smax = max.ToString("0")
        Else
            smax = max
        End If


        Try

            Dim sControl As String = txtBox.Text
            Dim sValue As Double

            If IsNumeric2(sControl) Then
                Try
                    f = Convert.ToSingle(sControl)
                Catch ex As System.Exception
                    ' IsNumeric2 accepted the text but Single could not parse it, which is treated
                    ' as invalid data.
                    txtBox.ForeColor = Color.Red
                    lblErrMessage.Visible = True
                    lblErrMessage.Text = CommonMessages.csInvalid_Data
                    ToolTip1.SetToolTip(txtBox, lblErrMessage.Text)
                    txtBox.BackColor = Color.Yellow
                    Ctrl_InvalidParamControl_OUT4 = txtBox
                    Do_txt_enabled(False)
                    txt_Test = False
                    Exit Function
                End Try
                Fmax = Convert.ToSingle(f)
                If (min <= Fmax And Fmax <= max) Then
                    ' no error occurred
                    If txtBox.ForeColor.Equals(System.Drawing.Color.Red) Then
                        ' Only a box left red by an earlier failure is restored and editing
                        ' re-enabled; an already valid box keeps its colours.
                        txtBox.BackColor = StartSender_BackColor
                        txtBox.ForeColor = StartSender_ForeColor

                        lblErrMessage.Text = ""
                        lblErrMessage.Visible = False
                        Do_txt_enabled(True)
                    End If
                    ' No invalid box remains to report.
                    Ctrl_InvalidParamControl_OUT4 = Nothing
                    txt_Test = True

                Else
                    lblErrMessage.Visible = True
                    txtBox.ForeColor = Color.Red
                    txtBox.BackColor = Color.Yellow
                    ' Gives, for example, the out-of-range text followed by " [0, 10000 ]".
                    lblErrMessage.Text = CommonMessages.csValue_out_of_range & " [" & smin & ", " & smax & " ]"
                    ToolTip1.SetToolTip(txtBox, lblErrMessage.Text)
                    Ctrl_InvalidParamControl_OUT4 = txtBox
                    Do_txt_enabled(False)
                    If Fmax > 1000000 Then
                        ' Assigning Text raises TextChanged again, so a huge entry is cut by tens
                        ' until it is no more than 1000000: 12345678 becomes 1234567, then 123456.
                        txtBox.Text = CType(Fmax, Long) \ 10
                    End If
                    txt_Test = False
                    Exit Function

                End If
            Else
                ' 209/076 Message "Value out of range" should be removed
                txtBox.ForeColor = Color.Red
                lblErrMessage.Visible = True
                lblErrMessage.Text = CommonMessages.csInvalid_Data
                ToolTip1.SetToolTip(txtBox, lblErrMessage.Text)
                txtBox.BackColor = Color.Yellow
                Do_txt_enabled(False)
                Ctrl_InvalidParamControl_OUT4 = txtBox
                txt_Test = False
                Exit Function

            End If
        Catch ex As System.Exception
            ' Any other failure returns False with the box colours unchanged.
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Reports whether the window holds edits, and enables Save and sets the main window's changed
    ''' flag when it does; it returns False while hidden or if anything throws.
    ''' </summary>
    Function Are_data_changed() As Boolean
        Try


            Dim Has_changed As Boolean = False

            If Me.Visible = False Then Exit Function


            ' A label showing an error counts as changed; only cData_not_changed counts as
            ' unchanged.
            If lblErrMessage.Text <> "" Then
                If lblErrMessage.Text = cData_not_changed Then
                    Return False
                End If
                Return True
            End If

            ' In Output group there isn't any ToolTip so the only way to check 
            ' if data was changed is to check the color...
            ' if data was changed the changed control's color is light gray

            Has_changed = False
            Dim cntr As Control

            For Each cntr In Coll_OUT4
                ' Light grey marks a changed value and yellow an invalid one; either is enough to
                ' enable Save.
                If cntr.BackColor.Equals(System.Drawing.Color.LightGray) Or _
                    cntr.BackColor.Equals(System.Drawing.Color.Yellow) Then
                    Has_changed = True
                    Do_mm_button_Enabled(Master_M_Form.btnSaveToBoard, True)
                    Exit For
                End If
                Application.DoEvents()

            Next cntr
            If Has_changed Then Master_M_Form.Flag_Are_Data_Changed = True
            Are_data_changed = Has_changed
        Catch ex As System.Exception
            ' no code is required
        End Try

    End Function
    ''' <summary>
    ''' Must run before Are_data_changed scans the boxes; Load calls it.
    ''' </summary>
    Sub Create_Coll_OUT4()

        Coll_OUT4 = New Collection

        Coll_OUT4.Add(txtOutput4onAfterEndFiLL)
        Coll_OUT4.Add(txtDelay_before_picking_up_the_Result)
        Coll_OUT4.Add(txtOutp4FlashesIfScaleIsEmpty_X_ms)

    End Sub

    ''' <summary>
    ''' Runs the three boxes in a fixed order; a box whose text will not convert throws, which skips
    ''' the boxes after it.
    ''' </summary>
    Private Sub UnDo()
        Try

            UnDoComp(UnReDelay_before_picking_up_the_Result, txtDelay_before_picking_up_the_Result.Text, iDelay_before_picking_up_the_Result)
            UnDoComp(UnReOutp4FlashesIfScaleIsEmpty_X_ms, txtOutp4FlashesIfScaleIsEmpty_X_ms.Text, iOutp4FlashesIfScaleIsEmpty_X_ms)
            UnDoComp(UnReOutput4onAfterEndFiLL, txtOutput4onAfterEndFiLL.Text, iOutput4onAfterEndFiLL)

        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Because a Text property passed ByRef is copied back after the call, assigning txt_Text
    ''' updates the box. The current text is saved for ReDo first, then replaced by the stored
    ''' number. For example, "750" against 500 saves "750" and shows "500".
    ''' </summary>
    Private Sub UnDoComp(ByRef Undo_Text As String, ByRef txt_Text As String, ByVal fUnDo_Number As Single)

        Dim fUnDo_Text As Single
        Undo_Text = txt_Text
        fUnDo_Text = Convert.ToSingle(txt_Text)
        ' The tolerance absorbs Single rounding, so only real differences rewrite the box.
        If Abs(fUnDo_Text - fUnDo_Number) > 0.00001 Then
            txt_Text = fUnDo_Number.ToString
        End If
    End Sub

    ''' <summary>
    ''' Writes the texts saved by the last UnDo back into the same three boxes.
    ''' </summary>
    Private Sub ReDo()
        Dim i As Integer = 0
        Try
            ReDoComp(txtDelay_before_picking_up_the_Result.Text, UnReDelay_before_picking_up_the_Result)
            ReDoComp(txtOutp4FlashesIfScaleIsEmpty_X_ms.Text, UnReOutp4FlashesIfScaleIsEmpty_X_ms)
            ReDoComp(txtOutput4onAfterEndFiLL.Text, UnReOutput4onAfterEndFiLL)
        Catch ex As System.Exception
        End Try

    End Sub
    ''' <summary>
    ''' Copies the saved text into the box when the two differ numerically or, when the saved text
    ''' is not numeric, as strings; a non-numeric box is always overwritten.
    ''' </summary>
    Private Sub ReDoComp(ByRef txt_Text As String, ByVal ReDo_Text As String)

        ' In Visual Basic, a string compared with Nothing also matches "", so an empty saved text
        ' is ignored too.
        If ReDo_Text = Nothing Then Exit Sub

        Try
            If IsNumeric2(txt_Text) Then
                If IsNumeric2(ReDo_Text) Then
                    If Abs(Convert.ToSingle(txt_Text) - Convert.ToSingle(ReDo_Text)) > 0.00001 Then
                        txt_Text = ReDo_Text
                    End If
                Else
                    If txt_Text <> ReDo_Text Then
                        txt_Text = ReDo_Text
                    End If
                End If
            Else
                txt_Text = ReDo_Text
            End If
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Toggles between UnDo and ReDo; each rewrite raises TextChanged, so the restored values are
    ''' validated and coloured again.
    ''' </summary>
    Private Sub btnUnReDo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUnReDo.Click
        ParamLockPW.Update_PW_Timeout()
        If btnUnReDo.Text = "UnDo" Then
            UnDo()
            btnUnReDo.Text = "ReDo"
        Else
            ReDo()
            btnUnReDo.Text = "UnDo"
        End If
        ' The boxes' own check only enables Save; the main window's check disables it when nothing is changed any more.
        Master_M_Form.Are_data_changed()
        ' The counter keeps rising, so after the first edit the button stays enabled.
        If UnReDoCounter > 0 Then btnUnReDo.Enabled = True
        UnReDoCounter = UnReDoCounter + 1
    End Sub

End Class
