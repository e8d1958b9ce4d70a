''' <summary>
''' The structure inputs: span, deck (sheeting), concrete, studs, mesh or fibre, and bar. Changes
''' in any part are raised again as propertyUpdated, with the part as sender.
''' </summary>
Public Class LorvaraStructure
    Private WithEvents m_span As SpanData
    Private WithEvents m_sheeting As SheetingData
    Private WithEvents m_concrete As ConcreteData
    Private WithEvents m_studs As StudsData
    Private WithEvents m_meshOrFiber As Mesh_Fiber_Data
    Private WithEvents m_bar As BarData

    Public Event propertyUpdated As System.ComponentModel.PropertyChangedEventHandler

    ''' <summary>
    ''' The deck comes first: the bar's locale defaults depend on it.
    ''' </summary>
    Public Sub New()
        m_sheeting = New SheetingData
        m_span = New SpanData
        m_concrete = New ConcreteData
        m_studs = New StudsData
        m_meshOrFiber = New Mesh_Fiber_Data
        m_bar = New BarData
    End Sub

    Public Sub ResetCodeData()
        Span.ResetCodeData()
        Concrete.ResetCodeData()
        Studs.ResetCodeData()
        MeshOrFiber.ResetCodeData()
        Bar.ResetCodeData()
    End Sub
    Public Sub ResetLocaleData()
        Sheeting.ResetLocaleData()
        Span.ResetLocaleData()
        Concrete.ResetLocaleData()
        Studs.ResetLocaleData()
        MeshOrFiber.ResetLocaleData()
        Bar.ResetLocaleData()
    End Sub

    ' The fields are WithEvents, so a part assigned here (as when a project is read) is forwarded
    ' in place of the one it replaces.
    Public Property Span As SpanData
        Get
            Return m_span
        End Get
        Set(value As SpanData)
            m_span = value
        End Set
    End Property
    Public Property Sheeting As SheetingData
        Get
            Return m_sheeting
        End Get
        Set(value As SheetingData)
            m_sheeting = value
        End Set
    End Property
    Public Property Concrete As ConcreteData
        Get
            Return m_concrete
        End Get
        Set(value As ConcreteData)
            m_concrete = value
        End Set
    End Property
    Public Property Studs As StudsData
        Get
            Return m_studs
        End Get
        Set(value As StudsData)
            m_studs = value
        End Set
    End Property
    Public Property MeshOrFiber As Mesh_Fiber_Data
        Get
            Return m_meshOrFiber
        End Get
        Set(value As Mesh_Fiber_Data)
            m_meshOrFiber = value
        End Set
    End Property
    Public Property Bar As BarData
        Get
            Return m_bar
        End Get
        Set(value As BarData)
            m_bar = value
        End Set
    End Property

    Private Sub SomePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_span.PropertyChanged, m_sheeting.PropertyChanged, m_concrete.PropertyChanged, m_studs.PropertyChanged, m_meshOrFiber.PropertyChanged, m_bar.PropertyChanged
        RaiseEvent propertyUpdated(sender, e)
    End Sub
End Class

''' <summary>
''' The profiled steel deck: profile name, nominal thickness (mm) and steel grade (e.g. "S350"),
''' as the current locale lists them. These three pick the deck's section properties.
''' </summary>
Public Class SheetingData
    Inherits ObjectPropertyChanged
    Private m_deckName As String
    Private m_thickness As Double
    Private m_deckPy As String

    Public Sub New()
        ResetLocaleData()
    End Sub
    ''' <summary>
    ''' The locale's default profile, with its default grade and that grade's default thickness.
    ''' </summary>
    Public Sub ResetLocaleData()
        Dim prof As Profile = ProjectManager.CurrentLocal.GetProfile(ProjectManager.CurrentLocal.DefaultProfile)
        Dim grd As Grade = prof.GetGradeByName(prof.DefaultGrade)
        m_deckName = prof.Name
        m_deckPy = grd.Name
        m_thickness = Double.Parse(grd.DefaultThickness)
    End Sub

    Public Property Deck_Name As String
        Get
            Return m_deckName
        End Get
        Set(value As String)
            If m_deckName = value Then Return
            m_deckName = value
            ProjectManager.ProjectChanged = True
            NotifyProperty("Deck_Name")
        End Set
    End Property
    ''' <summary>
    ''' The deck's name in the program's own range, which the deck-specific rules are written
    ''' against. The profiles are listed under those names, so it is the profile name.
    ''' </summary>
    Public ReadOnly Property Deck_EqName As String
        Get
            Return m_deckName
        End Get
    End Property
    Public Property Thickness As Double
        Get
            Return m_thickness
        End Get
        Set(value As Double)
            SetField(m_thickness, value, "Thickness")
        End Set
    End Property
    Public Property Deck_Py As String
        Get
            Return m_deckPy
        End Get
        Set(value As String)
            If m_deckPy = value Then Return
            m_deckPy = value
            ProjectManager.ProjectChanged = True
            NotifyProperty("Deck_Py")
        End Set
    End Property
End Class
