
' The controller's jobs, run headless through ProjectManager and PRISAVIAManager as the UI calls them.
<Collection("Program state")>
Public Class ControllerTests

    ' A new project of the code and its default locale, with its deck profile, as the main window makes it.
    Friend Shared Sub NewProjectOf(code As String)
        ' The code is set first and then its default locale. newProject must return True, and
        ' setCurrentProfile runs only once the project exists.
        ProjectManager.CurrentDesignCode = ProjectManager.Defaults.GetDesignCode(code)
        ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.CurrentDesignCode.DefaultLocale)
        Assert.True(ProjectManager.newProject())
        ProjectManager.setCurrentProfile()
    End Sub

    <Theory>
    <InlineData("BS5950")>
    <InlineData("Eurocode")>
    <InlineData("AS/NZS 2327")>
    Public Sub NewProjectIsAnalysedAndALongerSpanRaisesTheFactor(code As String)
        NewProjectOf(code)
        ' If CanAnalyze is False, the failure message joins every ErrorList description with "; ",
        ' so the reason shows in the test output.
        Assert.True(ProjectManager.CanAnalyze, String.Join("; ", MessageManager.ErrorList.Select(Function(m) m.Description)))
        Assert.True(PRISAVIAManager.Analyze())
        Assert.Equal(4, ProjectManager.Project.Stages.stageList.Count)
        Dim factors = {ProjectManager.ConstructionUnityFactor, ProjectManager.NormalUnityFactor, ProjectManager.ServiceabilityUnityFactor}
        Assert.All(factors, Sub(f) Assert.InRange(f, 0.01, 1.0))
        ' This is the largest factor for the default spans. It is the baseline the 4.2 m run must
        ' strictly exceed.
        Dim shortSpan As Double = ProjectManager.MaxUnityFactor

        ProjectManager.Project.ComdeckStructure.Span.Span1 = 4.2
        ProjectManager.Project.ComdeckStructure.Span.Span2 = 4.2
        Assert.True(PRISAVIAManager.Analyze())
        ' The failure message shows the values as "new <= baseline".
        Assert.True(ProjectManager.MaxUnityFactor > shortSpan, ProjectManager.MaxUnityFactor & " <= " & shortSpan)
    End Sub

    <Fact>
    Public Sub SavedProjectOpensWithItsInputs()
        NewProjectOf("Eurocode")
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "ComSlabTest.pmd")
        ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.4
        ProjectManager.Project.Loading.UDL.ILoad_Ilo = 4.5
        ProjectManager.Project.Job_Props.Reference = "JR-17"
        ProjectManager.ProjectFilePath = file
        ProjectManager.saveXmlProject()
        Assert.False(ProjectManager.ProjectChanged)

        ' Starting a BS5950 project before reopening means the code, span, load and reference
        ' checked afterwards can only come from the file.
        NewProjectOf("BS5950")
        ProjectManager.ProjectFilePath = file
        ' openTemplate is expected to return -1 when the file opens and 0 when the path does not
        ' exist, which is the ".missing" case.
        Assert.Equal(-1, ProjectManager.openTemplate())
        Assert.Equal("Eurocode", ProjectManager.CurrentDesignCode.Name)
        Assert.Equal(3.4, ProjectManager.Project.ComdeckStructure.Span.Span1)
        Assert.Equal(4.5, ProjectManager.Project.Loading.UDL.ILoad_Ilo)
        Assert.Equal("JR-17", ProjectManager.Project.Job_Props.Reference)
        ProjectManager.ProjectFilePath = file & ".missing"
        Assert.Equal(0, ProjectManager.openTemplate())
    End Sub

    <Fact>
    Public Sub ZeroSpanIsAnErrorThatStopsTheAnalysis()
        NewProjectOf("BS5950")
        ProjectManager.Project.ComdeckStructure.Span.Span1 = 0
        Assert.False(ProjectManager.CanAnalyze)
        Assert.Contains(MessageManager.StructureErrorList, Function(m) m.Type = ErrorMessage.ErrorType.Error.ToString())
    End Sub

    <Fact>
    Public Sub ChangingTheCodeResetsItsInputs()
        NewProjectOf("BS5950")
        Assert.Equal(1.4, ProjectManager.Project.Design.PartialLoads.Psf_Dead)
        ' 1.4 is the Psf_Dead a new BS5950 project must carry. It is changed to 1.1, so the 1.35
        ' read later can only come from the code change.
        ProjectManager.Project.Design.PartialLoads.Psf_Dead = 1.1
        ProjectManager.CurrentDesignCode = ProjectManager.Defaults.GetDesignCode("Eurocode")
        ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.CurrentDesignCode.DefaultLocale)
        ' CurrentCodeChanged runs after both the code and the locale are set. It must replace the
        ' edited value and mark the project as changed.
        ProjectManager.CurrentCodeChanged()
        Assert.Equal(1.35, ProjectManager.Project.Design.PartialLoads.Psf_Dead)
        Assert.True(ProjectManager.ProjectChanged)
    End Sub
End Class
