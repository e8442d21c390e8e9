' Prints the text of txtResults through one shared PrintDocument, pdoc, which the print, preview
' and page setup dialogs are all bound to, so settings chosen in page setup carry into later
' previews and prints. The PrintPage handler paginates by measuring how many characters fit the
' printable area and keeps its place in m_intCurrentChar between pages. btnPrint applies fixed
' margins without showing the setup dialog, then opens the preview. On close, the form blanks its
' entry in openPrintReports, using the index held in its Tag.
Imports System.Drawing.Printing
Imports System.ComponentModel
Public Class FrmPrintReport

    'Printing Objects
    Private WithEvents pdoc As New System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Zero-based offset of the next character of txtResults.Text to print; it carries across
    ''' PrintPage calls so each page continues where the last one stopped.
    ''' </summary>
    Private m_intCurrentChar As Integer

    Private Sub btnPrintDialog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintDialog.Click
        PrintDialog()
    End Sub

    Private Sub PrintDialog()
        Dim pd As PrintDialog
        pd = New PrintDialog
        pd.Document = pdoc
        If pd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Print raises PrintPage once per page until the handler sets HasMorePages to False.
            pdoc.Print()
        End If
    End Sub

    Private Sub btnPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintPreview.Click
        PrintPreview()
    End Sub

    Private Sub PrintPreview()
        Dim pp As PrintPreviewDialog
        pp = New PrintPreviewDialog
        ' Mono's preview has a ToolBar whose print button (the first) prints nothing; it prints the
        ' report here, to the printer rather than to the preview's own controller.
        For Each c As Control In pp.Controls
            If TypeOf c Is ToolBar Then AddHandler CType(c, ToolBar).ButtonClick, Sub(s, e) If e.Button Is CType(s, ToolBar).Buttons(0) Then pdoc.PrintController = New StandardPrintController : pdoc.Print()
        Next
        Try
            pp.Document = pdoc
            pp.ShowDialog()
        Catch ex As Exception
            MessageBox.Show("An error occurred while trying to load the document for Print Preview. Make sure you currently have access to a printer. A printer must be connected and accessible for Print Preview to work.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The dialog is disposed even when ShowDialog failed, because the Catch above handles the
        ' error.
        pp.Dispose()
    End Sub

    Private Sub btnPageSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPageSetup.Click
        PageSetup()
    End Sub

    ''' <summary>
    ''' A show1Hide0 of 1 shows the dialog and keeps its settings only on OK; any other value
    ''' applies the 20-unit margins to pdoc silently.
    ''' </summary>
    Private Sub PageSetup(Optional ByVal show1Hide0 As Integer = 1)
        Dim psd As PageSetupDialog
        psd = New PageSetupDialog
        With psd
            .Document = pdoc
            ' Editing a clone leaves pdoc's settings untouched when the dialog is cancelled.
            .PageSettings = CType(pdoc.DefaultPageSettings.Clone(), Printing.PageSettings)
            Dim m As New Printing.Margins()
            m.Left = 20
            m.Right = 20
            m.Top = 20
            m.Bottom = 20
            ' Margins are in hundredths of an inch, so 20 is 0.2 inch; they replace any earlier
            ' margins each time this runs.
            .PageSettings.Margins = m
        End With
        If show1Hide0 = 1 Then
            If psd.ShowDialog = Windows.Forms.DialogResult.OK Then
                pdoc.DefaultPageSettings = psd.PageSettings
            End If
        Else
            pdoc.DefaultPageSettings = psd.PageSettings
        End If
    End Sub
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Debug.WriteLine("Print Document")
        Dim font As Font
        font = txtResults.Font
        Dim pageSetup As Printing.PageSettings = pdoc.DefaultPageSettings
        ' PaperSize gives portrait dimensions; for example, Letter at 850 by 1100 with 20 margins
        ' gives a printable width of 810 and a height of 1060.
        Dim printableHeight As Integer = pageSetup.PaperSize.Height - pageSetup.Margins.Top - pageSetup.Margins.Bottom
        Dim printableWidth As Integer = pageSetup.PaperSize.Width - pageSetup.Margins.Left - pageSetup.Margins.Right
        Dim marginLeft As Integer = pageSetup.Margins.Left
        Dim marginTop As Integer = pageSetup.Margins.Top
        Dim temp As Integer

        ' In landscape the swap turns the Letter example into a width of 1060 and a height of 810.
        If pdoc.DefaultPageSettings.Landscape = True Then
            temp = printableHeight
            printableHeight = printableWidth
            printableWidth = temp
        End If
        Dim charsPerLine As Integer = printableHeight / font.Height

        Dim bounds As New RectangleF(marginLeft, marginTop, printableWidth, printableHeight)
        Dim strFormat As New StringFormat(StringFormatFlags.LineLimit)
        ' MeasureString with LineLimit returns in charsFitted how many characters from the current
        ' offset fit in whole lines; Mid is one-based, hence offset + 1.
        Dim charsFitted, linesFilled As Integer

        'Handle Pagination
        e.Graphics.MeasureString(Mid(Me.txtResults.Text, m_intCurrentChar + 1), font, New SizeF(printableWidth, printableHeight), strFormat, charsFitted, linesFilled)

        'Draw the text
        e.Graphics.DrawString(Mid(Me.txtResults.Text, m_intCurrentChar + 1), font, Brushes.Black, bounds, strFormat)

        'More pages?
        m_intCurrentChar += charsFitted
        ' For example, with 5000 characters and 3000 fitting, the offset 3000 is below 5000 and
        ' another page follows; the next page fits the rest and printing stops.
        If m_intCurrentChar < txtResults.Text.Length Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            ' Resetting lets a later preview or print start again from the first character.
            m_intCurrentChar = 0
        End If
    End Sub

    Friend Sub Do_Report_Interface()

        ' For an 800 by 600 form, the text box gets top 60, left 41 (40.8 rounded) and width 680.
        Dim wt As Integer = Me.Width
        Dim ht As Integer = Me.Height

        Dim mrgnTop As Integer = 0.1 * Me.Height
        Dim mrgnBtm As Integer = mrgnTop
        Dim mrgnLeft As Integer = mrgnTop
        Dim mrgnRght As Integer = mrgnTop

        txtResults.Top = mrgnTop
        txtResults.Left = 0.051 * wt
        txtResults.Width = 0.85 * wt

    End Sub

    Private Sub btnPrint_Preview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint_Preview.Click
    End Sub

    Private Sub btnPage_Setup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPage_Setup.Click

        PageSetup()

    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        ' Margins are applied without the dialog, then the preview opens, where printing is done
        ' from its toolbar.
        PageSetup(0)
        PrintPreview()

    End Sub

    Private Sub btnCloseReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseReport.Click

        Me.Close()

    End Sub

    Private Sub odlgDocument_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub FrmPrintReport_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

        ' The closing form's Tag is read as an index into openPrintReports, and that entry is
        ' cleared.
        Dim index As Integer = CInt(sender.Tag)
        openPrintReports(index) = ""

    End Sub

End Class
