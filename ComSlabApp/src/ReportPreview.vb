Imports C1.C1PrintDocument
Imports System.Drawing.Printing
Imports PRISAVIA.modGLB

''' <summary>
''' The report of the analysed project, made by the generator of its design code: shown page by
''' page in a window, or sent to the printer.
''' </summary>
Public Class ReportPreview
    Inherits Form

    ''' <summary>
    ''' Pixel gap around and between the pages stacked on the canvas.
    ''' </summary>
    Private Const PageGap As Integer = 10
    Private ReadOnly m_doc As New C1PrintDocument
    Private WithEvents m_pages As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
    Private WithEvents m_canvas As New PictureBox With {.BackColor = Color.Gray}
    Private WithEvents m_printBtn As New ToolStripButton("Print")
    ''' <summary>
    ''' Index of the next page to print. PrintDirect resets it before each print run, and PrintPage
    ''' advances it.
    ''' </summary>
    Private m_printedPage As Integer

    Public Sub New(ByVal data As MelneniaReportData)
        Text = ComSlabRes.MelneNiaResourcesManager.ReportTitle
        Icon = ComSlabRes.MelneNiaResourcesManager.SoftwareIcon
        Size = New Size(880, 900)
        ' Any design code other than BS5950 or ANZS falls back to the Eurocodes generator.
        Select Case data.design_code
            Case design_code.BS5950
                Call New MelneniaBS5950ReportGenerator(data).generateBS5950Report(m_doc)
            Case design_code.ANZS
                Call New MelneniaNZSASReportGenerator(data).generateEurocodesReport(m_doc)
            Case Else
                Call New MelneniaEurocodesReportGenerator(data).generateEurocodesReport(m_doc)
        End Select
        Dim page As Size = PagePixels()
        ' The canvas holds all pages stacked with gaps, and Math.Max keeps room for one page when
        ' there are none. Example: two pages 1123 pixels high give 2 × (1123 + 10) + 10 = 2276.
        m_canvas.Size = New Size(page.Width + 2 * PageGap, Math.Max(1, m_doc.Pages.Count) * (page.Height + PageGap) + PageGap)
        m_pages.Controls.Add(m_canvas)
        Controls.Add(m_pages)
        Dim bar As New ToolStrip
        bar.Items.Add(m_printBtn)
        Controls.Add(bar)
    End Sub

    ''' <summary>
    ''' The document the generator made.
    ''' </summary>
    Public ReadOnly Property Document As C1PrintDocument
        Get
            Return m_doc
        End Get
    End Property

    ''' <summary>
    ''' The page size is treated as points at 72 per inch and scaled to pixels at 96 per inch.
    ''' Example: a width of 595 gives 793 pixels.
    ''' </summary>
    Private Function PagePixels() As Size
        Return New Size(CInt(m_doc.PageSize.Width * 96 / 72), CInt(m_doc.PageSize.Height * 96 / 72))
    End Function

    Private Sub m_canvas_Paint(sender As Object, e As PaintEventArgs) Handles m_canvas.Paint
        Dim page As Size = PagePixels()
        For i As Integer = 0 To m_doc.Pages.Count - 1
            ' This offset must match the height formula in New, or pages would be cut off or leave
            ' blank space.
            Dim top As Integer = PageGap + i * (page.Height + PageGap)
            e.Graphics.FillRectangle(Brushes.White, PageGap, top, page.Width, page.Height)
            ' Restoring the saved state undoes the translation, so each page's offset starts from
            ' the origin instead of adding to the previous one.
            Dim state = e.Graphics.Save()
            e.Graphics.TranslateTransform(PageGap, top)
            m_doc.RenderPage(e.Graphics, i)
            e.Graphics.Restore(state)
        Next
    End Sub

    ''' <summary>
    ''' Prints every page on the default printer, on A4 as the pages are laid out.
    ''' </summary>
    Public Sub PrintDirect()
        Using pd As New PrintDocument
            pd.DocumentName = Text
            ' If no A4 size is listed, the printer's default paper is kept. If several are listed,
            ' the last one wins.
            For Each size As PaperSize In pd.PrinterSettings.PaperSizes
                If size.Kind = PaperKind.A4 Then pd.DefaultPageSettings.PaperSize = size
            Next
            m_printedPage = 0
            AddHandler pd.PrintPage, AddressOf PrintPage
            pd.Print()
        End Using
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        e.Graphics.PageUnit = GraphicsUnit.Point
        ' With PageUnit in points, the hard margins, given in hundredths of an inch, are
        ' multiplied by 0.72 to become points. Shifting back by them puts page coordinates at the
        ' paper edge; for example, a margin of 25 gives 18 points.
        e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX * 0.72F, -e.PageSettings.HardMarginY * 0.72F)
        m_doc.RenderPage(e.Graphics, m_printedPage, True)
        m_printedPage += 1
        ' The job ends once the last page has been printed.
        e.HasMorePages = m_printedPage < m_doc.Pages.Count
    End Sub

    Private Sub m_printBtn_Click(sender As Object, e As EventArgs) Handles m_printBtn.Click
        PrintDirect()
    End Sub
End Class
