''' <summary>
''' Holds span geometry and support settings for the slab: the span, construction and concrete span
''' types, two span lengths, the support width, the number of props and the prop width. Every value
''' comes from ProjectManager's general defaults in the constructor, and both reset methods do
''' nothing, so a change of design code or locale leaves them untouched. Setters set
''' ProjectManager.ProjectChanged when the value differs and raise NotifyProperty for listeners.
''' </summary>
Public Class SpanData
    Inherits ObjectPropertyChanged
    Private m_SpanType As Integer
    Private m_ConType As Integer
    Private m_ConcreteSpanType As Integer
    Private m_Span1 As Double
    Private m_Span2 As Double
    Private m_SupWidth As Double
    Private m_DeckProp As Integer
    Private m_PropWidth As Double

    Public Sub New()
        m_SpanType = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultType
        ' The length and width defaults are strings parsed with Double.Parse, which uses the
        ' current culture and throws on text that is not a number.
        m_Span1 = Double.Parse(ProjectManager.Defaults.GeneralDefault.SpanDefaults.Length1)
        m_Span2 = Double.Parse(ProjectManager.Defaults.GeneralDefault.SpanDefaults.Length2)
        m_SupWidth = Double.Parse(ProjectManager.Defaults.GeneralDefault.SpanDefaults.SupportWidth)
        m_DeckProp = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultNumOfProps
        m_PropWidth = Double.Parse(ProjectManager.Defaults.GeneralDefault.SpanDefaults.PropWidth)
        m_ConType = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultConType
        ' The concrete span type is read from the concrete defaults rather than the span defaults.
        m_ConcreteSpanType = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.DefaultSpanType
    End Sub
    Public Sub ResetCodeData()
        Return
    End Sub
    Public Sub ResetLocaleData()
        Return
    End Sub
    Public Property SpanType() As Integer
        Get
            Return m_SpanType
        End Get
        Set(ByVal Value As Integer)
            ' The Integer setters assign and notify on every set, even for an equal value; only
            ' the changed flag depends on a difference.
            If m_SpanType <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_SpanType = Value
            NotifyProperty("Span_type")
        End Set
    End Property
    Public Property ConType() As Integer
        Get
            Return m_ConType
        End Get
        Set(ByVal Value As Integer)
            If m_ConType <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_ConType = Value
            ' ConType raises the same "Span_type" name as SpanType, so a listener on that name
            ' cannot tell which of the two was set.
            NotifyProperty("Span_type")
        End Set
    End Property

    Public Property ConcreteSpanType() As Integer
        Get
            Return m_ConcreteSpanType
        End Get
        Set(ByVal Value As Integer)
            If m_ConcreteSpanType <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_ConcreteSpanType = Value
            NotifyProperty("Concrete_Span_Type")
        End Set
    End Property

    Public Property Span1() As Double
        Get
            Return m_Span1
        End Get
        Set(ByVal Value As Double)
            ' The Double setters do nothing when the new value equals the stored one.
            If m_Span1 <> Value Then
                ProjectManager.ProjectChanged = True
                m_Span1 = Value
                NotifyProperty("Span1")
            End If
        End Set
    End Property

    Public Property Span2() As Double
        Get
            Return m_Span2
        End Get
        Set(ByVal Value As Double)
            If m_Span2 <> Value Then
                ProjectManager.ProjectChanged = True
                m_Span2 = Value
                NotifyProperty("Span2")
            End If
        End Set
    End Property

    Public Property SupWidth() As Double
        Get
            Return m_SupWidth
        End Get
        Set(ByVal Value As Double)
            If m_SupWidth <> Value Then
                ProjectManager.ProjectChanged = True
                m_SupWidth = Value
                NotifyProperty("SupWidth")
            End If
        End Set
    End Property
    Public Property PropWidth() As Double
        Get
            Return m_PropWidth
        End Get
        Set(ByVal Value As Double)
            If m_PropWidth <> Value Then
                ProjectManager.ProjectChanged = True
                m_PropWidth = Value
                NotifyProperty("PropWidth")
            End If
        End Set
    End Property
    Public Property Deck_Prop() As Integer
        Get
            Return m_DeckProp
        End Get
        Set(ByVal Value As Integer)
            If m_DeckProp <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_DeckProp = Value
            NotifyProperty("Deck_Prop")
        End Set
    End Property

End Class
