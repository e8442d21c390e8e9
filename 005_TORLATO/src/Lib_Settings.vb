''' <summary>
''' Filling library: lists the .Lbr files of Full_Library_Dir_name and shows the "key, value"
''' lines of the chosen one; Load puts its filling values into the main form (as if typed, so
''' they are marked and saved as edits), Delete removes the file.
''' </summary>
Public Class Lib_Settings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The list holds only file names without the .Lbr extension, and File_Name rebuilds the full
    ''' path from whichever name is selected.
    ''' </summary>
    Friend WithEvents lstLibrary As New ListBox With {.Dock = DockStyle.Left, .Width = 180}
    Friend txtContent As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Friend WithEvents btnLoad As New Button With {.Text = "Load"}
    Friend WithEvents btnDelete As New Button With {.Text = "Delete", .Left = 80}
    Private pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}

    Public Sub New()
        Text = "Library"
        ClientSize = New Size(480, 320)
        pnlButtons.Controls.AddRange(New Control() {btnLoad, btnDelete})
        Controls.AddRange(New Control() {txtContent, lstLibrary, pnlButtons})
        Fill_List()
    End Sub

    Private Sub Fill_List()
        lstLibrary.Items.Clear()
        txtContent.Text = ""
        ' When the folder is missing the list stays empty, SelectedIndex stays -1, and Load and
        ' Delete return at once.
        If IO.Directory.Exists(Full_Library_Dir_name) Then
            For Each s As String In IO.Directory.GetFiles(Full_Library_Dir_name, "*.Lbr")
                lstLibrary.Items.Add(IO.Path.GetFileNameWithoutExtension(s))
            Next
        End If
    End Sub

    Private Function File_Name() As String
        ' lstLibrary.Text is the selected name, so folder "D:\Lib" and item "Sugar" give
        ' "D:\Lib\Sugar.Lbr".
        Return Full_Library_Dir_name & "\" & lstLibrary.Text & ".Lbr"
    End Function

    Private Sub lstLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstLibrary.SelectedIndexChanged
        If lstLibrary.SelectedIndex >= 0 Then txtContent.Text = IO.File.ReadAllText(File_Name())
    End Sub

    ''' <summary>
    ''' The lines Save_Filling_2_Library writes from the form and the Advanced window (the fixed
    ''' lines between are not the board's values and stay unused): boxes get the text, check boxes
    ''' are clicked when they differ, FillingBy 1 = by weight, iOption 1 = first option.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        If lstLibrary.SelectedIndex < 0 Then Exit Sub
        Dim m As FrmTORLATOS = Master_M_Form
        ' Maps library keys to the main form's controls; a key not in the map is skipped.
        Dim keys As New Dictionary(Of String, Control) From {{"Fill_Name", m.txtLibName}, {"SetPoint_index", m.cbxSetPointIndex},
            {"SetPoint1", m.txtSetpoint1}, {"SetPoint2", m.txtSetpoint2}, {"SetPoint3", m.txtSetpoint3}, {"SlowValue(%)", m.txtSlowSpeedAmount},
            {"Filling_Timeout_ms", m.txtFill_Timeout}, {"AutoCorrection", m.ChkAutoCorrection}, {"Averaging", m.txtBufferSize},
            {"A_T_Activate", m.ChkAutoTare}, {"A_T_Lo", m.txtTareLoLimit}, {"A_T_Hi", m.txtTareHiLimit}, {"StartFromNumber", m.txtStartFromNumber},
            {"txtHiLimit(%)", m.txtHiLimit}, {"DeltaWeight(%)", m.txtWeightInterval}, {"DeltaTime_ms", m.txtDeltaTime_ms},
            {"StabilizationTimeout_ms", m.txtStabilizationTimeout}, {"LazyFilling", m.ChkLazyFillingActive}, {"Splitted 1st Batch", m.chkSplitted_1st_Batch}}
        ' The three Advanced-window keys are added only while that window exists; otherwise their
        ' lines are ignored.
        If m.frm_Output4 IsNot Nothing Then
            keys.Add("Delay before_picking_up_the_Result", m.frm_Output4.txtDelay_before_picking_up_the_Result)
            keys.Add("Outp4FlashesIfScaleIsEmpty_X_ms", m.frm_Output4.txtOutp4FlashesIfScaleIsEmpty_X_ms)
            keys.Add("Output4onAfterEndFiLL", m.frm_Output4.txtOutput4onAfterEndFiLL)
        End If
        For Each sLine As String In IO.File.ReadAllLines(File_Name())
            ' Splits at the first ", ", so "SetPoint1, 12, 5" gives key "SetPoint1" and value "12,
            ' 5"; a line without ", " is skipped.
            Dim i As Integer = sLine.IndexOf(", ")
            If i < 0 Then Continue For
            Dim sKey As String = sLine.Substring(0, i), sValue As String = sLine.Substring(i + 2)
            If sKey = "FillingBy" Then
                ' Any value other than "1", even an empty one, selects the second option.
                If sValue = "1" Then m._OptFillingBy_1.Checked = True Else m._OptFillingBy_2.Checked = True
            ElseIf sKey = "iOption" Then
                If sValue = "1" Then m._Option1_1.Checked = True Else m._Option1_2.Checked = True
            ElseIf keys.ContainsKey(sKey) AndAlso TypeOf keys(sKey) Is CheckBox Then
                ' Raising Click instead of setting Checked lets an auto-check box toggle itself
                ' and run its Click handlers, so the change is marked like a user edit. CBool
                ' needs "True", "False" or a number.
                If CType(keys(sKey), CheckBox).Checked <> CBool(sValue) Then InvokeOnClick(keys(sKey), EventArgs.Empty)
            ElseIf keys.ContainsKey(sKey) Then
                ' Setting Text raises TextChanged when the value differs, which runs the form's
                ' own edit checks.
                keys(sKey).Text = sValue
            End If
        Next
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        If lstLibrary.SelectedIndex < 0 Then Exit Sub
        ' The attributes are reset first so that a read-only library file can still be deleted.
        IO.File.SetAttributes(File_Name(), IO.FileAttributes.Normal)
        IO.File.Delete(File_Name())
        Fill_List()
    End Sub

    Private Sub Lib_Settings_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The main form's Library button stays enabled only while a library file remains.
        Master_M_Form.btnLibrary.Enabled = Library_File_Exists()
    End Sub
End Class
