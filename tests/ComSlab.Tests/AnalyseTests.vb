' Analyse and results from the main window, and switching design code and locale through the tools.
<Collection("Program state")>
Public Class AnalyseTests

    ' Hovers over a tool; the text the info panel then shows.
    Private Shared Function Hover(main As ComSlabApp.MainForm, key As String) As String
        ' Ui.Item resolves the tool by its key. ToolStripItem.OnMouseEnter is protected, so it is
        ' invoked by reflection, and the call still dispatches to any override. The test relies on
        ' that call to fill the info panel label that is read next.
        Dim it = Ui.Item(main, key)
        GetType(ToolStripItem).GetMethod("OnMouseEnter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(it, {EventArgs.Empty})
        Return CStr(main.m_infoControl.m_UltraMessageLbl.Value)
    End Function

    ' The main window's stage factor labels: construction, normal, serviceability, fire, maximum.
    Private Shared Function StageTexts(main As ComSlabApp.MainForm) As String()
        ' The five controls are non-public MainForm properties, read by name. Their order fixes
        ' the indexes the tests use, 3 for fire and 4 for the maximum, and it must match the order
        ' of the results panel labels compared in the first test.
        Return {"m_constructionStageTxt", "m_normalStageTxt", "m_ServiceabilityStageTxt", "m_FireStagetxt", "m_maxUnityFactorTxt"}.Select(Function(n) CType(GetType(ComSlabApp.MainForm).GetProperty(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main), Control).Text).ToArray()
    End Function

    ''' <summary>
    ''' Runs once per design code with the same factor rules. A code whose analysis leaves any
    ''' factor outside 0.01 to 1.0 therefore fails only its own case.
    ''' </summary>
    <Theory>
    <InlineData("BS5950")>
    <InlineData("Eurocode")>
    <InlineData("AS/NZS 2327")>
    Public Sub AnalyseFillsTheStageFactorsAndResultsAndALongerSpanRaisesTheMaximum(code As String)
        Ui.WithMainWindow(code, Sub(main)
                                 ' Tab 3 is the results tab. It stays disabled until an analysis
                                 ' succeeds, and it is disabled again whenever the results are
                                 ' dropped.
                                 Assert.False(main.m_MainUltraTab.Tabs(3).Enabled)
                                 ' The click is made inside Ui.Answering, whose returned
                                 ' collection must be empty here. It holds one item when a design
                                 ' code is switched with OK.
                                 Assert.Empty(Ui.Answering(Sub() Ui.Click(main, "analyse_sToolBtn")))
                                 ' Double.Parse uses the current culture, so the labels must be
                                 ' written in the culture the test runs in.
                                 Dim f = StageTexts(main).Select(Function(t) Double.Parse(t)).ToArray()
                                 Assert.All(f, Sub(x) Assert.InRange(x, 0.01, 1.0))
                                 ' The maximum label must equal the largest of the four stage
                                 ' factors exactly. For example, stages 0.42, 0.77, 0.31 and 0.55
                                 ' give 0.77, so both labels must show the same digits.
                                 Assert.Equal(f.Take(4).Max(), f(4))
                                 Assert.True(main.m_MainUltraTab.Tabs(3).Enabled)
                                 With main.m_ResultsControl
                                     ' The results panel repeats the five values as text, in the
                                     ' same order as StageTexts.
                                     Assert.Equal(StageTexts(main), { .m_ConstructionMaxUfValueLbl.Text, .m_NormalMaxUfValueLbl.Text, .m_ServiceabilityMaxUFValueLbl.Text, .m_FireMaxUFValueLbl.Text, .m_overAllMaxUFLbl.Text})
                                     Assert.True(Double.Parse(.m_aLbl.Text) > 0 AndAlso Double.Parse(.m_mLbl.Text) > 0)
                                     Assert.NotNull(.m_overAllPassPic.Image)
                                 End With

                                 ' Typing a span clears the results; analysing again gives a larger maximum,
                                 ' and a modular ratio filled in by the analysis leaves the typed span unsaved.
                                 main.m_StructureControl.spanLength1Txt.Value = "4.2"
                                 ' Setting the span through Value is enough to drop the results:
                                 ' all five labels go empty and the results tab is disabled before
                                 ' any new analysis runs.
                                 Assert.Equal({"", "", "", "", ""}, StageTexts(main))
                                 Assert.False(main.m_MainUltraTab.Tabs(3).Enabled)
                                 main.m_StructureControl.autoModularRatioChk.Checked = True
                                 Ui.Answering(Sub() Ui.Click(main, "analyse_sToolBtn"))
                                 ' When the new maximum is not strictly larger than the first
                                 ' run's, which f(4) still holds, the failure message shows both
                                 ' values.
                                 Assert.True(Double.Parse(StageTexts(main)(4)) > f(4), StageTexts(main)(4) & " <= " & f(4))
                                 Assert.True(ProjectManager.ProjectChanged)
                             End Sub)
    End Sub

    <Fact>
    Public Sub InvalidInputsOnlyRefreshTheMessageGrid()
        Ui.WithMainWindow("Eurocode", Sub(main)
                                       ' A zero span is invalid input, so the analysis that
                                       ' follows must stop at validation.
                                       main.m_StructureControl.spanLength1Txt.Value = "0"
                                       Assert.Empty(Ui.Answering(Sub() Ui.Click(main, "Analyse")))
                                       Assert.Equal({"", "", "", "", ""}, StageTexts(main))
                                       ' No dialog appears and no factor is written. DoAnalyse
                                       ' staying False shows that the analysis itself did not run.
                                       Assert.False(ProjectManager.DoAnalyse)
                                       main.m_MainUltraTab.SelectedTab = main.m_MainUltraTab.Tabs(3)
                                       ' Selecting the disabled results tab must not make it the
                                       ' selected tab.
                                       Assert.NotSame(main.m_ResultsTab.Tab, main.m_MainUltraTab.SelectedTab)
                                       ' The message grid is a non-public property of the message
                                       ' control, fetched by reflection. At least one of its rows
                                       ' must have the Type Error, which is how the invalid span
                                       ' is reported.
                                       Dim grid = CType(main.m_MessageControl.GetType().GetProperty("m_Grid", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main.m_MessageControl), Infragistics.Win.UltraWinGrid.UltraGrid)
                                       Assert.Contains(grid.Rows.Cast(Of Object), Function(r) CStr(CType(r, Infragistics.Win.UltraWinGrid.UltraGridRow).Cells("Type").Value) = "Error")
                                   End Sub)
    End Sub

    <Fact>
    Public Sub CodeAndLocaleToolsSwitchTheProjectAndDropTheResults()
        Ui.WithMainWindow("Eurocode", Sub(main)
                                       ' A first analysis enables the results tab, so the code
                                       ' switch below can be seen to drop the results.
                                       Ui.Answering(Sub() Ui.Click(main, "analyse_sToolBtn"))
                                       Assert.True(main.m_MainUltraTab.Tabs(3).Enabled)
                                       ' Cancel keeps the code; OK switches it, and the new code's locale popup alone shows.
                                       Ui.Answering(Sub() Ui.Click(main, "BS5950_toolBtn"), DialogResult.Cancel)
                                       Assert.Equal("Eurocode", ProjectManager.CurrentDesignCode.Name)
                                       ' With OK the click yields exactly one item from Answering.
                                       ' Both the project's stored code and the ProjectManager's
                                       ' current code then become BS5950.
                                       Assert.Single(Ui.Answering(Sub() Ui.Click(main, "BS5950_toolBtn"), DialogResult.OK))
                                       Assert.Equal("BS5950", ProjectManager.Project.Job_Props.curProject_iCode)
                                       Assert.Equal("BS5950", ProjectManager.CurrentDesignCode.Name)
                                       ' Only the popup of the active design code is visible on
                                       ' the toolbar.
                                       Assert.True(main.m_ToolbarsManager.Tools("BS5950_PopUp").SharedProps.Visible)
                                       Assert.False(main.m_ToolbarsManager.Tools("Eurocode_PopUp").SharedProps.Visible)
                                       ' Switching code drops the results: the tab is disabled and
                                       ' the maximum label is empty.
                                       Assert.False(main.m_MainUltraTab.Tabs(3).Enabled)
                                       Assert.Equal("", StageTexts(main)(4))

                                       Ui.Answering(Sub() Ui.Click(main, "analyse_sToolBtn"))
                                       Assert.True(main.m_MainUltraTab.Tabs(3).Enabled)
                                       ' Hover returns the info panel text, so each tool's
                                       ' description is checked by one distinctive phrase rather
                                       ' than in full.
                                       Assert.Contains("in accordance with AS/NZS 2327.", Hover(main, "AS/NZS 2327_toolBtn"))
                                       Assert.Contains("available in New Zealand only.", Hover(main, "BS5950_New Zealand_toolBtn"))
                                       ' Choosing the New Zealand locale sets both the stored and
                                       ' the current locale. It also resets the mesh type to the
                                       ' New Zealand default from the general reinforcement
                                       ' defaults, which disables the results again.
                                       Ui.Answering(Sub() Ui.Click(main, "BS5950_New Zealand_toolBtn"), DialogResult.OK)
                                       Assert.Equal("New Zealand", ProjectManager.Project.Job_Props.iLocale)
                                       Assert.Equal("New Zealand", ProjectManager.CurrentLocal.Name)
                                       Assert.Equal(ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DefaultNZType, ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type)
                                       Assert.False(main.m_MainUltraTab.Tabs(3).Enabled)
                                       Ui.Answering(Sub() Ui.Click(main, "analyse_sToolBtn"))
                                       ' Index 3 is the fire stage, which must still give a factor
                                       ' in range after the locale change.
                                       Assert.InRange(Double.Parse(StageTexts(main)(3)), 0.01, 1.0)
                                   End Sub)
    End Sub
End Class
