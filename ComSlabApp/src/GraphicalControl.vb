''' <summary>
''' Hosts up to three graph controls inside a split container and relays their focus requests to
''' whoever listens on this control. The cross-section graph fills the first panel, the
''' general-arrangement graph fills the second, and the loading graph takes the first panel after
''' both are emptied. Each Show method creates its graph on first use and then reuses it. Each
''' Update method disposes the current graph and builds a fresh one before showing it.
''' </summary>
Public Class GraphicalControl
    Private m_crossSectionGraph As CrossSectionGraph = Nothing
    Private m_generalArrangementGraph As GeneralArrangementGraph = Nothing
    Private m_loadingGraph As LoadingGraph = Nothing

    Public Event SetFocus(ByVal propName As String)
    Public ReadOnly Property CrossSection As CrossSectionGraph
        Get
            Return m_crossSectionGraph
        End Get
    End Property
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub GraphicalControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Public Sub ShowCrossSectionGraph()
        ' Creation happens only once; later calls just re-host the same instance.
        If m_crossSectionGraph Is Nothing Then
            m_crossSectionGraph = New CrossSectionGraph()
            AddHandler m_crossSectionGraph.SetFocus, AddressOf getFocus
        End If

        ' Clearing first keeps exactly one graph in the panel, so this replaces the loading graph
        ' if that was shown.
        splitContainer1.Panel1.Controls.Clear()
        splitContainer1.Panel1.Controls.Add(m_crossSectionGraph)
        m_crossSectionGraph.Dock = DockStyle.Fill
    End Sub

    Public Sub UpdateCrossSectionGraph()
        If m_crossSectionGraph IsNot Nothing Then
            ' Detaching before Dispose stops the discarded graph from still reaching getFocus.
            RemoveHandler m_crossSectionGraph.SetFocus, AddressOf getFocus
            m_crossSectionGraph.Dispose()
        End If
        m_crossSectionGraph = New CrossSectionGraph()
        AddHandler m_crossSectionGraph.SetFocus, AddressOf getFocus
        ' The field is already set here, so Show skips creation and only docks the new instance.
        ShowCrossSectionGraph()
    End Sub

    ''' <summary>
    ''' Passes a child graph's property name through unchanged as this control's own SetFocus event.
    ''' </summary>
    Public Sub getFocus(ByVal propName As String)
        RaiseEvent SetFocus(propName)
    End Sub

    Public Sub ShowGeneralArrangementGraph()
        If m_generalArrangementGraph Is Nothing Then
            m_generalArrangementGraph = New GeneralArrangementGraph()
            AddHandler m_generalArrangementGraph.SetFocus, AddressOf getFocus
        End If

        splitContainer1.Panel2.Controls.Clear()
        splitContainer1.Panel2.Controls.Add(m_generalArrangementGraph)
        m_generalArrangementGraph.Dock = DockStyle.Fill

    End Sub

    Public Sub UpdateGeneralArrangementGraph()
        If m_generalArrangementGraph IsNot Nothing Then
            RemoveHandler m_generalArrangementGraph.SetFocus, AddressOf getFocus
            m_generalArrangementGraph.Dispose()
        End If
        m_generalArrangementGraph = New GeneralArrangementGraph()
        AddHandler m_generalArrangementGraph.SetFocus, AddressOf getFocus
        ShowGeneralArrangementGraph()
    End Sub

    Public Sub ShowLoadingGraph()
        If m_loadingGraph Is Nothing Then
            m_loadingGraph = New LoadingGraph()
        End If

        splitContainer1.Panel1.Controls.Clear()
        ' Both panels are emptied, hiding the other two graphs; their instances stay in their
        ' fields for the next Show call.
        splitContainer1.Panel2.Controls.Clear()

        splitContainer1.Panel1.Controls.Add(m_loadingGraph)
        m_loadingGraph.Dock = DockStyle.Fill

    End Sub
    Public Sub UpdateLoadingGraph()
        ' No SetFocus handler is attached to the loading graph, so there is none to remove.
        If m_loadingGraph IsNot Nothing Then m_loadingGraph.Dispose()
        m_loadingGraph = New LoadingGraph()
        ShowLoadingGraph()
    End Sub

    Public Sub ShowGraphics()
        TableLayoutPanel1.Visible = True
    End Sub

End Class
