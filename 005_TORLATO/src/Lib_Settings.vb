''' <summary>
''' Filling library: lists the .Lbr files of Full_Library_Dir_name and shows the "key, value"
''' lines of the chosen one.
''' </summary>
Public Class Lib_Settings
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstLibrary As New ListBox With {.Dock = DockStyle.Left, .Width = 180}
    Friend txtContent As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}

    Public Sub New()
        Text = "Library"
        ClientSize = New Size(480, 320)
        Controls.AddRange(New Control() {txtContent, lstLibrary})
        If IO.Directory.Exists(Full_Library_Dir_name) Then
            For Each s As String In IO.Directory.GetFiles(Full_Library_Dir_name, "*.Lbr")
                lstLibrary.Items.Add(IO.Path.GetFileNameWithoutExtension(s))
            Next
        End If
    End Sub

    Private Sub lstLibrary_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstLibrary.SelectedIndexChanged
        txtContent.Text = IO.File.ReadAllText(Full_Library_Dir_name & "\" & lstLibrary.Text & ".Lbr")
    End Sub

    Private Sub Lib_Settings_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Master_M_Form.btnLibrary.Enabled = True
    End Sub
End Class
