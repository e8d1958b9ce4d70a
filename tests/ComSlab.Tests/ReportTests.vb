
' The reports as the user asks for them: Print Preview > Summary / Full Report after an analysis.
' (Print Report sends the same pages to the system's printer; it needs one, so it is checked by hand.)
<Collection("Program state")>
Public Class ReportTests

    ' Runs a click that shows the report preview; returns the text of the document shown, once it has pages.
    Private Shared Function Preview(main As ComSlabApp.MainForm, key As String) As String
        ' text stays Nothing unless a visible preview with at least one page appears, so the
        ' NotNull assertion fails when no report was shown.
        Dim text As String = Nothing
        ' Ticks are handled only while messages are pumped on this thread during the click, and
        ' closing the preview there lets the click finish.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim p = Application.OpenForms.OfType(Of ComSlabApp.ReportPreview).FirstOrDefault(Function(f) f.Visible)
                                       If p Is Nothing Then Return
                                       ' A preview with no pages yet is still closed, which leaves
                                       ' text Nothing and fails the test.
                                       If p.Document.Pages.Count > 0 Then text = p.Document.Text
                                       p.Close()
                                   End Sub
            timer.Start()
            ' Answering also dismisses with OK any message boxes the report shows.
            Ui.Answering(Sub() Ui.Click(main, key))
        End Using
        Assert.NotNull(text)
        Return text
    End Function

    <Theory>
    <InlineData("BS5950", "SECTION DESIGNED TO BRITISH STANDARDS")>
    <InlineData("Eurocode", "Section Designed to Eurocodes")>
    <InlineData("AS/NZS 2327", "Section Designed to AS/NZS 2327")>
    Public Sub SummaryAndFullReportShowTheProjectsFigures(code As String, note As String)
        ' WithMainWindow starts each case on a new project of the given code and closes every form
        ' afterwards.
        Ui.WithMainWindow(code, Sub(main)
                   ProjectManager.Project.Job_Props.Reference = "JR-4711"
                   ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.15
                   Ui.Answering(Sub() Ui.Click(main, "Analyse"))
                   ' A positive fire unity factor shows the analysis ran before the reports are
                   ' built.
                   Assert.True(ProjectManager.FireUnityFactor > 0)
                   Dim summary = Preview(main, "SummaryPreview")
                   Dim full = Preview(main, "FullPreview")
                   For Each rep In {summary, full}
                       Assert.Contains(note, rep)
                       Assert.Contains("JR-4711", rep)
                       Assert.Contains("3.15 m", rep)
                       Assert.Contains(ProjectManager.ConstructionUnityFactor.ToString("0.00"), rep)
                       Assert.Contains(ProjectManager.FireUnityFactor.ToString("0.00"), rep)
                   Next
                   ' For example, a summary of 3000 characters needs a full report of more than
                   ' 6000.
                   Assert.True(full.Length > 2 * summary.Length)
                              End Sub)
    End Sub

    ' The Eurocode imposed-load deflection limit is the span over the limit ratio, at most 20 mm.
    <Fact>
    Public Sub TheFullReportLimitsImposedLoadDeflectionBySpan()
        Ui.WithMainWindow("Eurocode", Sub(main)
                   Ui.Answering(Sub() Ui.Click(main, "Analyse"))
                   Dim engine = PRISAVIAManager.PrisaviaProject
                   ' Worked example: with slab_Leff 3.5 and lLoad_idL 350, 1000 * 3.5 / 350 gives
                   ' 10, below the 20 cap, so it is printed as 10.00 mm.
                   Dim limit = Math.Min(20, 1000 * engine.slab_Leff / engine.lLoad_idL)
                   ' Staying under 20 proves the printed figure comes from the span ratio rather
                   ' than the cap.
                   Assert.True(limit < 20)
                   Assert.Contains("Allowable deflection (20 mm max) " & vbTab & limit.ToString("0.00") & " mm", Preview(main, "FullPreview"))
                              End Sub)
    End Sub

    ' Of the two punching shear resistances under a concentrated load, the smaller governs and is printed.
    <Theory>
    <InlineData("Eurocode")>
    <InlineData("AS/NZS 2327")>
    Public Sub TheFullReportPrintsTheGoverningPunchingResistance(code As String)
        Ui.WithMainWindow(code, Sub(main)
                   ' Single fails unless setting the count to 1 leaves exactly one point load.
                   main.m_LoadingControl.numberOfpointLoadTxt.Text = "1"
                   Dim load = ProjectManager.Project.Loading.PointLoads.Single()
                   load.Point_live = 8
                   load.Point_location = 1500
                   Ui.Answering(Sub() Ui.Click(main, "Analyse"))
                   Dim engine = PRISAVIAManager.PrisaviaProject
                   ' The "#0.00 N/mm²" format turns 0.5 into "0.50 N/mm²", matching the report's
                   ' text.
                   Dim smaller = Format(Math.Min(engine.punch_nu_Rdmax, engine.punch_nu_Rdc), "#0.00 N/mm²")
                   ' The two resistances must differ once formatted, or the check could not tell
                   ' which one the report printed.
                   Assert.NotEqual(Format(Math.Max(engine.punch_nu_Rdmax, engine.punch_nu_Rdc), "#0.00 N/mm²"), smaller)
                   Assert.Contains("Punching shear resistance " & vbTab & smaller, Preview(main, "FullPreview"))
                              End Sub)
    End Sub

    <Fact>
    Public Sub AReportAfterAChangedInputShowsTheNewAnalysis()
        Ui.WithMainWindow("Eurocode", Sub(main)
                   Ui.Answering(Sub() Ui.Click(main, "Analyse"))
                   ' No Analyse click follows the span change, so a higher factor must come from
                   ' reanalysis triggered by the change or by the preview.
                   Dim before = ProjectManager.MaxUnityFactor
                   ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.6
                   Dim rep = Preview(main, "SummaryPreview")
                   Assert.Contains("3.60 m", rep)
                   Assert.True(ProjectManager.MaxUnityFactor > before)
                              End Sub)
    End Sub
End Class
