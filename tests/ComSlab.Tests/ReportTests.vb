
' The reports as the user asks for them: Print Preview > Summary / Full Report after an analysis.
' (Print Report sends the same pages to the system's printer; it needs one, so it is checked by hand.)
<Collection("Program state")>
Public Class ReportTests

    Private Shared Function Strips(c As Control) As IEnumerable(Of ToolStrip)
        Return If(TypeOf c Is ToolStrip, {DirectCast(c, ToolStrip)}, {}).Concat(c.Controls.Cast(Of Control).SelectMany(AddressOf Strips))
    End Function

    ' Clicks the menu or toolbar item reached by the captions given.
    Private Shared Sub Click(main As Form, ParamArray path() As String)
        Dim it As ToolStripItem = Nothing, items = Strips(main).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem))
        For k = 0 To path.Length - 1
            it = items.First(Function(i) i.Text = path(k) AndAlso i.Available AndAlso (k = path.Length - 1 OrElse TypeOf i Is ToolStripDropDownItem))
            If TypeOf it Is ToolStripDropDownItem Then items = DirectCast(it, ToolStripDropDownItem).DropDownItems.Cast(Of ToolStripItem)
        Next
        Assert.True(it.Enabled, String.Join(" > ", path) & " is disabled")
        it.PerformClick()
    End Sub

    ' Runs a click that shows the report preview; returns the text of the document shown, once it has pages.
    Private Shared Function Preview(main As Form, ParamArray path() As String) As String
        Dim text As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim p = Application.OpenForms.OfType(Of ComSlabApp.ReportPreview).FirstOrDefault(Function(f) f.Visible)
                                       If p Is Nothing Then Return
                                       If p.Document.Pages.Count > 0 Then text = p.Document.Text
                                       p.Close()
                                   End Sub
            timer.Start()
            Ui.Answering(Sub() Click(main, path))
        End Using
        Assert.NotNull(text)
        Return text
    End Function

    <Theory>
    <InlineData("BS5950", "SECTION DESIGNED TO BRITISH STANDARDS")>
    <InlineData("Eurocode", "Section Designed to Eurocodes")>
    <InlineData("AS/NZS 2327", "Section Designed to AS/NZS 2327")>
    Public Sub SummaryAndFullReportShowTheProjectsFigures(code As String, note As String)
        Ui.Run(Sub()
                   ControllerTests.NewProjectOf(code)
                   Dim main = Ui.StartUnlocked()
                   Try
                       ProjectManager.Project.Job_Props.Reference = "JR-4711"
                       ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.15
                       Ui.Answering(Sub() Click(main, "Analysis", "Analyse"))
                       Assert.True(ProjectManager.FireUnityFactor > 0)
                       Dim summary = Preview(main, "File", "Print Preview", "Summary")
                       Dim full = Preview(main, "File", "Print Preview", "Full Report")
                       For Each rep In {summary, full}
                           Assert.Contains(note, rep)
                           Assert.Contains("JR-4711", rep)
                           Assert.Contains("3.15 m", rep)
                           Assert.Contains(ProjectManager.ConstructionUnityFactor.ToString("0.00"), rep)
                           Assert.Contains(ProjectManager.FireUnityFactor.ToString("0.00"), rep)
                       Next
                       Assert.True(full.Length > 2 * summary.Length)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AReportAfterAChangedInputShowsTheNewAnalysis()
        Ui.Run(Sub()
                   ControllerTests.NewProjectOf("Eurocode")
                   Dim main = Ui.StartUnlocked()
                   Try
                       Ui.Answering(Sub() Click(main, "Analysis", "Analyse"))
                       Dim before = ProjectManager.MaxUnityFactor
                       ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.6
                       Dim rep = Preview(main, "Print Preview", "Summary")
                       Assert.Contains("3.60 m", rep)
                       Assert.True(ProjectManager.MaxUnityFactor > before)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub
End Class
