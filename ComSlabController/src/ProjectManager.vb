Imports System.IO
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports System.Windows.Forms
Imports ComSlabRes
Imports LORVARA.RPU.Client

''' <summary>
''' The program's model: the open project, the defaults and code data it is built from, the
''' current design code, locale and deck profile, and the project file jobs.
''' </summary>
Public Module ProjectManager
    Public Enum SectionStatus
        Pass
        Fail
        Unsatisfactory
    End Enum

    Public Delegate Sub SlabAlphaUpdater(ByVal alpha As Single)

    Private Const FileFilter As String = "MelneNia project (*.pmd)|*.pmd"

    ' The registration and update client.
    Public _rpu As New RegistrationClient

    ' Fields are initialised in this order: the defaults first, since the current code and locale
    ' are read from them.
    Public Defaults As SciDefaults = LoadData(Of SciDefaults)("SciDefaults.xml")
    Private ReadOnly m_codeData As DesignCodeData = LoadData(Of DesignCodeData)("CodeData.xml")
    Private ReadOnly m_bsProfiles As List(Of BSProfile) = LoadData(Of List(Of BSProfile))("BSProfiles.xml")
    Private ReadOnly m_ecProfiles As List(Of EcProfile) = LoadData(Of List(Of EcProfile))("ECProfiles.xml")

    Public Project As BrimelixProject
    Public CurrentDesignCode As DesignCode = Defaults.GetDesignCode(Defaults.DefaultDesignCode)
    Public CurrentLocal As Locale = CurrentDesignCode.GetLocale(CurrentDesignCode.DefaultLocale)
    Public CurrentProfile As SciProfile
    Public ProjectChanged As Boolean
    Public ProjectFilePath As String = String.Empty
    ' True once the current inputs have been analysed; any change clears it.
    Public DoAnalyse As Boolean
    ' Set by the main window so that the engine's modular ratio reaches the structure inputs.
    Public UpdateSlabAlpha As SlabAlphaUpdater

    Private Function LoadData(Of T)(ByVal name As String) As T
        Using s As Stream = MelneNiaResourcesManager.GetResourceStream(name, "Data")
            Return CType(New XmlSerializer(GetType(T)).Deserialize(s), T)
        End Using
    End Function

#Region "Code data"
    Public ReadOnly Property DesignCodeList As List(Of String)
        Get
            Return Defaults.DesignCodesList.Select(Function(c) c.Name).ToList()
        End Get
    End Property
    Public ReadOnly Property DefaultCodeData_BS5950 As BS5950CodeData
        Get
            Return m_codeData.BS5950
        End Get
    End Property
    Public ReadOnly Property DefaultEurocodeCodeData As LimitStateCodeData
        Get
            Return m_codeData.Eurocode
        End Get
    End Property
    Public ReadOnly Property DefaultASNZSCodeData As LimitStateCodeData
        Get
            Return m_codeData.ASNZS
        End Get
    End Property

    ''' <summary>
    ''' The section properties of a deck, Nothing when the code has none for it. BS5950 has its own
    ''' table; the Eurocode and AS/NZS 2327 share one.
    ''' </summary>
    Public Function GetProfile(ByVal code As String, ByVal deck As String, ByVal thickness As String, ByVal grade As String) As SciProfile
        Dim profiles As IEnumerable(Of SciProfile) = If(code = "BS5950", m_bsProfiles.Cast(Of SciProfile), m_ecProfiles.Cast(Of SciProfile))
        Return profiles.FirstOrDefault(Function(p) p.Deck = deck AndAlso Val(p.Thickness) = Val(thickness) AndAlso p.Grade = grade)
    End Function

    Public Sub setCurrentProfile()
        With Project.ComdeckStructure.Sheeting
            CurrentProfile = GetProfile(CurrentDesignCode.Name, .Deck_Name, .Thickness, .Deck_Py)
        End With
    End Sub

    ''' <summary>
    ''' The mesh of that name in the list the code and locale use (the AS/NZS list for AS/NZS 2327
    ''' and New Zealand), matched on its value or on the start of its display text.
    ''' </summary>
    Public Function GetMeshEnumType(ByVal meshType As String) As MeshEnumType
        With Defaults.GeneralDefault.ReinforcementDefaults
            Dim list As List(Of MeshEnumType) = If(CurrentLocal.Name = "New Zealand" Or CurrentDesignCode.Name = "AS/NZS 2327", .TypeNZList, .TypeList)
            Return list.FirstOrDefault(Function(m) m.Value = meshType OrElse m.DisplayValue.StartsWith(meshType & " "))
        End With
    End Function
#End Region

#Region "Project"
    Public ReadOnly Property ProjectName As String
        Get
            Return If(ProjectFilePath = String.Empty, "Untitled", Path.GetFileNameWithoutExtension(ProjectFilePath))
        End Get
    End Property

    ''' <summary>
    ''' A new project of the current design code and locale, from the defaults.
    ''' </summary>
    Public Function newProject() As Boolean
        Project = New BrimelixProject()
        Project.Job_Props.curProject_iCode = CurrentDesignCode.Name
        Project.Job_Props.iLocale = CurrentLocal.Name
        ProjectFilePath = String.Empty
        ProjectChanged = False
        DoAnalyse = False
        Return True
    End Function

    ''' <summary>
    ''' Reads a project file. The design code and locale it names become current before the
    ''' sections are built, so that their defaults are those of the file's code.
    ''' </summary>
    Private Sub LoadProject(ByVal file As String)
        Dim job As XElement = XDocument.Load(file).Root.Element("Job_Props")
        Dim code As DesignCode = Defaults.GetDesignCode(CStr(job.Element("curProject_iCode")))
        If code Is Nothing Then Throw New InvalidDataException(file & " is not a project of a known design code.")
        CurrentDesignCode = code
        CurrentLocal = If(code.GetLocale(CStr(job.Element("iLocale"))), code.GetLocale(code.DefaultLocale))
        Using s As New FileStream(file, FileMode.Open, FileAccess.Read)
            Project = CType(New XmlSerializer(GetType(BrimelixProject)).Deserialize(s), BrimelixProject)
        End Using
        DoAnalyse = False
    End Sub

    ''' <summary>
    ''' Asks for a project file and opens it. ProjectChanged is True afterwards only when a file
    ''' was opened.
    ''' </summary>
    Public Sub openXmlProject()
        ProjectChanged = False
        Using dlg As New OpenFileDialog With {.Filter = FileFilter}
            If dlg.ShowDialog() <> DialogResult.OK Then Return
            Try
                LoadProject(dlg.FileName)
                ProjectFilePath = dlg.FileName
                ProjectChanged = True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Open Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Opens the template at ProjectFilePath as a new, unnamed project. Returns -1 when it was
    ''' opened, 0 when it could not be read.
    ''' </summary>
    Public Function openTemplate() As Integer
        Try
            LoadProject(ProjectFilePath)
        Catch ex As Exception
            Return 0
        End Try
        ProjectFilePath = String.Empty
        ProjectChanged = False
        Return -1
    End Function

    Public Sub saveXmlProject()
        If ProjectFilePath = String.Empty Then
            saveAsXmlProject()
            Return
        End If
        Using s As New FileStream(ProjectFilePath, FileMode.Create)
            Call New XmlSerializer(GetType(BrimelixProject)).Serialize(s, Project)
        End Using
        ProjectChanged = False
    End Sub

    Public Sub saveAsXmlProject()
        Using dlg As New SaveFileDialog With {.Filter = FileFilter, .FileName = ProjectName}
            If dlg.ShowDialog() <> DialogResult.OK Then Return
            ProjectFilePath = dlg.FileName
        End Using
        saveXmlProject()
    End Sub

    ''' <summary>
    ''' Offers to save a changed project. False when the user cancels, or cancels the save.
    ''' </summary>
    Public Function CloseProject() As Boolean
        If Not ProjectChanged Then Return True
        Select Case MessageBox.Show("Do you want to save changes to the current project?", MelneNiaResourcesManager.MainInterfaceTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.None)
            Case DialogResult.Yes
                saveXmlProject()
                Return Not ProjectChanged
            Case DialogResult.No
                Return True
        End Select
        Return False
    End Function

    Public Sub CurrentCodeChanged()
        Project.ResetCodeSpecificInputs()
        setCurrentProfile()
        ProjectChanged = True
    End Sub

    Public Sub CurrentLocaleChanged()
        Project.ResetLocaleSpecificInputs()
        setCurrentProfile()
        ProjectChanged = True
    End Sub
#End Region

#Region "Validation and results"
    Public Sub ClearErrorLists()
        MessageManager.StructureErrorList.Clear()
        MessageManager.LoadingErrorList.Clear()
        MessageManager.DesignErrorList.Clear()
        MessageManager.ErrorList.Clear()
    End Sub

    ''' <summary>
    ''' Validates the whole project; only errors, not warnings, stop the analysis.
    ''' </summary>
    Public ReadOnly Property CanAnalyze As Boolean
        Get
            ValidationManager.ProjectVlidate()
            Return Not MessageManager.hasError()
        End Get
    End Property

    Public Sub ResetFactors()
        Project.Stages.stageList.Clear()
        Project.MaxUF = 0
    End Sub

    Private Function StageUnityFactor(ByVal name As String) As Double
        Dim stage As SciStage = Project.Stages.stageList.FirstOrDefault(Function(s) s.Name = name)
        Return If(stage Is Nothing, 0, stage.MaxUF)
    End Function
    Public ReadOnly Property ConstructionUnityFactor As Double
        Get
            Return StageUnityFactor("Construction stage")
        End Get
    End Property
    Public ReadOnly Property NormalUnityFactor As Double
        Get
            Return StageUnityFactor("Normal stage")
        End Get
    End Property
    Public ReadOnly Property ServiceabilityUnityFactor As Double
        Get
            Return StageUnityFactor("Serviceability stage")
        End Get
    End Property
    Public ReadOnly Property FireUnityFactor As Double
        Get
            Return StageUnityFactor("Fire stage")
        End Get
    End Property
    Public ReadOnly Property MaxUnityFactor As Double
        Get
            Return Project.MaxUF
        End Get
    End Property
#End Region

#Region "Updates"
    ''' <summary>
    ''' At start, when automatic updates are on.
    ''' </summary>
    Public Sub checkForUpdate()
        If _rpu.GetUpdateMode Then updateNow(False)
    End Sub

    ''' <summary>
    ''' Asks the update service for a newer version; sayLatest also reports when there is none.
    ''' </summary>
    Public Sub updateNow(ByVal sayLatest As Boolean)
        Try
            If _rpu.IsNewVersionAvailable(MelneNiaResourcesManager.Version) Then
                MessageBox.Show("A newer version of " & MelneNiaResourcesManager.SoftwareName & " is available.", "Software Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf sayLatest Then
                MessageBox.Show("You have the latest version of " & MelneNiaResourcesManager.SoftwareName & ".", "Software Update", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("An internet connection cannot be established, so the software cannot check for a newer version.", "Software Update Check", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
#End Region
End Module
