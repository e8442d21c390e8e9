Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' The calibration library: the *.Lbr files Save_Calib_2_Library writes in Full_Library_Dir_name,
''' sorted by name or by date. A file whose LibraryCheckSum does not fit its values can't be
''' applied. "Save to board" asks the main loop (Flag_Try_To_save_Calib_From_Library), which calls
''' Do_Calibration_From_library.
''' </summary>
Public Class Lib_CalibForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The list shows file names without the .Lbr extension, and File_Name rebuilds the full path
    ''' from the selected item, so an entry's text must stay the file's exact base name.
    ''' </summary>
    Friend WithEvents lstFiles As New ListBox With {.Left = 8, .Top = 8, .Width = 220, .Height = 250}
    Friend GrSort As New GroupBox With {.Text = "Sort by", .Left = 8, .Top = 262, .Width = 220, .Height = 44}
    ''' <summary>
    ''' rbName and rbDate sit in the same GroupBox, so checking one unchecks the other and both
    ''' raise CheckedChanged on each switch.
    ''' </summary>
    Friend WithEvents rbName As New RadioButton With {.Text = "Name", .Left = 8, .Top = 16, .Width = 90, .Checked = True}
    Friend WithEvents rbDate As New RadioButton With {.Text = "Date", .Left = 110, .Top = 16, .Width = 90}
    Friend txtCalib_Name As New TextBox With {.Left = 240, .Top = 8, .Width = 260, .ReadOnly = True}
    Friend txtDetails As New TextBox With {.Left = 240, .Top = 36, .Width = 260, .Height = 150, .Multiline = True, .ReadOnly = True}
    ''' <summary>
    ''' These four controls are shown only for files with at least 12 lines, which hold the real
    ''' mV/V and zero balance.
    ''' </summary>
    Friend LbLLoadCellmV_V_REAL As New Label With {.Text = "Load cell mV/V:", .Left = 240, .Top = 195, .Width = 110}
    Friend txtLoadCellmV_V_REAL As New TextBox With {.Left = 350, .Top = 192, .Width = 80, .ReadOnly = True}
    Friend LbLZeroBalance As New Label With {.Text = "Zero balance %:", .Left = 240, .Top = 221, .Width = 110}
    Friend txtZeroBalance_REAL As New TextBox With {.Left = 350, .Top = 218, .Width = 80, .ReadOnly = True}
    ''' <summary>
    ''' Enabled only when the board's password is correct and the selected file passed its checks
    ''' (see Do_txt_enabled).
    ''' </summary>
    Friend WithEvents btnSaveToBoard As New Button With {.Text = "Save to board", .Left = 240, .Top = 250, .Width = 110}
    Friend WithEvents btnDelete As New Button With {.Text = "Delete", .Left = 356, .Top = 250, .Width = 70}
    Friend WithEvents btnClose As New Button With {.Text = "Close", .Left = 432, .Top = 250, .Width = 68}
    ''' <summary>
    ''' Hidden until 'Save to board' is clicked, then handed to Try_Save_To_Bord to show progress.
    ''' </summary>
    Friend ProgressBar1 As New ProgressBar With {.Left = 240, .Top = 284, .Width = 260, .Height = 14, .Visible = False}
    Friend fZeroBalance_REAL_Old, fLoadCellmV_V_REAL_old As Single
    ''' <summary>Values of the selected file's lines 1 to 9: name, mV/V index, capacity, maximum load, resolution index, zero, gain, unit index, check sum.</summary>
    Private sValues(8) As String
    ''' <summary>
    ''' True only while the selected file has its "IMS" line and a matching check sum; relisting
    ''' resets it, so 'Save to board' stays off until a valid file is chosen.
    ''' </summary>
    Private bValid As Boolean

    Public Sub New()
        Text = btnLibrary_Text
        ClientSize = New Size(508, 312)
        GrSort.Controls.AddRange(New Control() {rbName, rbDate})
        ' The controls keep the fixed positions set in their declarations; only the radio buttons
        ' go inside GrSort.
        Controls.AddRange(New Control() {lstFiles, GrSort, txtCalib_Name, txtDetails, LbLLoadCellmV_V_REAL, txtLoadCellmV_V_REAL,
                                         LbLZeroBalance, txtZeroBalance_REAL, btnSaveToBoard, btnDelete, btnClose, ProgressBar1})
    End Sub

    ''' <summary>Lists the library's files, sorted by name or newest first.</summary>
    Public Sub Read_Lib_Calib_form()
        Dim Files As New List(Of String)
        ' A missing library folder gives an empty list, not an exception.
        If Directory.Exists(Full_Library_Dir_name) Then Files.AddRange(Directory.GetFiles(Full_Library_Dir_name, "*.Lbr"))
        If rbDate.Checked Then
            ' Comparing b to a puts the newest last-write time first; each comparison reads both
            ' files' times from disk.
            Files.Sort(Function(a, b) File.GetLastWriteTime(b).CompareTo(File.GetLastWriteTime(a)))
        Else
            ' Sorts by file name alone, ignoring case and the folder part.
            Files.Sort(Function(a, b) String.Compare(Path.GetFileName(a), Path.GetFileName(b), True))
        End If
        ' Clearing the items also drops the selection, so details, the REAL fields and bValid are
        ' reset to match.
        lstFiles.Items.Clear()
        For Each f As String In Files
            lstFiles.Items.Add(Path.GetFileNameWithoutExtension(f))
        Next
        txtCalib_Name.Text = "" : txtDetails.Text = ""
        Show_REAL(False)
        bValid = False
        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
    End Sub

    ''' <summary>
    ''' For a selected entry "Scale1" the path is Full_Library_Dir_name &amp; "\Scale1.Lbr".
    ''' </summary>
    Private Function File_Name() As String
        Return Full_Library_Dir_name & "\" & CStr(lstFiles.SelectedItem) & ".Lbr"
    End Function

    Private Sub Show_REAL(ByVal FT As Boolean)
        LbLLoadCellmV_V_REAL.Visible = FT : txtLoadCellmV_V_REAL.Visible = FT
        LbLZeroBalance.Visible = FT : txtZeroBalance_REAL.Visible = FT
    End Sub

    ''' <summary>
    ''' Shows the selected file. Its lines are "Name, value"; the check sum is the main window's
    ''' code of the values of lines 2 to 8, as Save_Calib_2_Library made it.
    ''' </summary>
    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstFiles.SelectedIndexChanged
        ' Clearing or relisting raises this event with no selection; nothing is read then.
        If lstFiles.SelectedIndex < 0 Then Exit Sub
        Dim Lines() As String = File.ReadAllLines(File_Name())
        ' Emptying every slot keeps values of the previously selected file from surviving when
        ' this file has fewer than 9 lines.
        Array.Clear(sValues, 0, 9)
        For i As Integer = 0 To Math.Min(8, Lines.Length - 1)
            ' Keeps the text after the first comma, trimmed: "Gain, 0.00123" gives "0.00123"; a
            ' line without a comma is kept whole, since IndexOf gives -1 and the Substring starts
            ' at 0.
            sValues(i) = Lines(i).Substring(Lines(i).IndexOf(",") + 1).Trim()
        Next
        bValid = Lines.Length >= 10 AndAlso Lines(9) = "IMS" AndAlso
                 Master_M_Form.Get_Check_Sum_4_Library(String.Concat(sValues(1), sValues(2), sValues(3), sValues(4), sValues(5), sValues(6), sValues(7))) = sValues(8)
        txtCalib_Name.Text = sValues(0)
        If bValid Then
            txtDetails.Text = "Load cell mV/V: " & Master_M_Form.CbxLoadCellmV_V.Items(CInt(sValues(1))) & vbCrLf &
                "Unit: " & Master_M_Form.Cbx_Unit.Items(CInt(sValues(7))) & vbCrLf &
                "Full load cell(s) capacity: " & sValues(2) & vbCrLf &
                "Maximum applied capacity: " & sValues(3) & vbCrLf &
                "Resolution: " & ResolutionCalib(CInt(sValues(4))) & vbCrLf &
                "Zero A/D: " & sValues(5) & vbCrLf & "Gain: " & sValues(6)
        Else
            ' A damaged file keeps 'Save to board' disabled, but Delete stays available so it can
            ' be removed.
            txtDetails.Text = "This file is damaged: its check sum does not fit its values."
        End If
        ' Lines 11 and 12 follow a Fast Digital Calibration.
        Show_REAL(Lines.Length >= 12)
        If Lines.Length >= 12 Then
            ' Takes the text after the colon: "Load cell mV/V: 2.0" gives "2.0".
            txtLoadCellmV_V_REAL.Text = Lines(10).Substring(Lines(10).IndexOf(":") + 1).Trim()
            txtZeroBalance_REAL.Text = Lines(11).Substring(Lines(11).IndexOf(":") + 1).Trim()
            fLoadCellmV_V_REAL_old = CSng(txtLoadCellmV_V_REAL.Text)
            fZeroBalance_REAL_Old = CSng(txtZeroBalance_REAL.Text)
        End If
        ' Called again because bValid and the selection have just changed.
        Do_txt_enabled(ParamLockPW.Flag_PARAM_LOCK_CORRECT_PW)
    End Sub

    ''' <summary>Without the board's password nothing can be applied or deleted.</summary>
    Public Sub Do_txt_enabled(ByVal FT As Boolean)
        btnSaveToBoard.Enabled = FT And bValid
        ' Delete needs only the password and a selection, not a valid file.
        btnDelete.Enabled = FT And lstFiles.SelectedIndex >= 0
    End Sub

    Private Sub Sort_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbName.CheckedChanged, rbDate.CheckedChanged
        ' sender is late bound under Option Strict Off; only the button that became checked
        ' relists, so one switch reads the folder once.
        If sender.Checked Then Read_Lib_Calib_form()
    End Sub

    Private Sub btnSaveToBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveToBoard.Click
        ' The bar is shown before the flag is raised, so it is visible while the main loop saves.
        ProgressBar1.Visible = True
        ' Nothing is written here: the main loop sees the flag and calls
        ' Do_Calibration_From_library.
        Master_M_Form.Flag_Try_To_save_Calib_From_Library = True
    End Sub

    ''' <summary>
    ''' Puts the file's parameters into the wizard and saves them with the file's zero and gain
    ''' (Library_Zero_A2D, Library_Gain) to the board.
    ''' </summary>
    Public Sub Do_Calibration_From_library()
        ' The gain keeps the file's text as is, while the zero must be an integer text for CInt.
        Library_Gain = sValues(6)
        Library_Zero_A2D = CInt(sValues(5))
        With Master_M_Form
            .txtCalib_Name.Text = sValues(0)
            ' The stored indexes are turned back into combo texts, the same mapping the details
            ' box uses.
            .CbxLoadCellmV_V.Text = CStr(.CbxLoadCellmV_V.Items(CInt(sValues(1))))
            .Cbx_Unit.Text = CStr(.Cbx_Unit.Items(CInt(sValues(7))))
            .txtLoadCellsCapacity.Text = sValues(2)
            .txtMaximumLoad.Text = sValues(3)
            .CbxResolution.Text = ResolutionCalib(CInt(sValues(4)))
            ' This form's button and progress bar are passed in, so the save reports on the
            ' library window.
            .Try_Save_To_Bord(2, btnSaveToBoard, ProgressBar1)
        End With
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        ' Button2, 'No', is the default, so pressing Enter does not delete.
        If MessageBox.Show("Delete " & CStr(lstFiles.SelectedItem) & " from the library?", CommonMessages.cAttention, MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Sub
        ' Clearing the read-only attribute first lets File.Delete remove a read-only file, which
        ' it would otherwise refuse.
        File.SetAttributes(File_Name(), FileAttributes.Normal)
        File.Delete(File_Name())
        ' Relisting drops the deleted name and the selection, and disables the buttons again.
        Read_Lib_Calib_form()
    End Sub

    ''' <summary>Closing hides the window; the Library button opens it again.</summary>
    Private Sub Lib_CalibForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close is turned into hiding; other closes, such as application shutdown, go
        ' ahead.
        If e.CloseReason <> CloseReason.UserClosing Then Exit Sub
        e.Cancel = True
        Hide()
        ' The Library button is enabled again, so the hidden window can be reopened.
        Master_M_Form.btnLibrary.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        ' Close from code passes through FormClosing as a user close, so this hides the window
        ' too.
        Close()
    End Sub

End Class
