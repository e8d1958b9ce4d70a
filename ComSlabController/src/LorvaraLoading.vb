' Keeps a slab's loading: one uniform load plus lists of parallel, perpendicular and point loads.
' Each list has a separately stored count and a currently selected item. Events from the uniform
' load and the three current items, and the count setters' own notifications, all pass through
' SomePropertyChanged into PropertyUpdated, so one subscription sees every relayed change.
Imports System.ComponentModel

Public Class LorvaraLoading
    Private WithEvents m_udlLoad As UdlLoad


    Private m_parallelLoad As List(Of ParallelLoad)
    Private WithEvents m_currentParallel As ParallelLoad
    Private m_numberOfParallel As Integer
    Private m_perpendisularLoad As List(Of PerpendicularLoad)
    Private WithEvents m_currentPerpendicular As PerpendicularLoad
    Private m_numberOfPerpendicular As Integer
    Private m_pointLoad As List(Of PointLoading)
    Private WithEvents m_currentPoint As PointLoading
    Private m_numberOfPoint As Integer

    Public Event PropertyUpdated As System.ComponentModel.PropertyChangedEventHandler
    Sub New()
        m_udlLoad = New UdlLoad
        m_parallelLoad = New List(Of ParallelLoad)
        m_perpendisularLoad = New List(Of PerpendicularLoad)
        m_pointLoad = New List(Of PointLoading)
    End Sub
    'Parrallel Load
    Public Property NumberOfParralel() As Integer
        Get
            Return Me.m_numberOfParallel
        End Get
        Set(ByVal value As Integer)
            ' The count is stored apart from ParallelLoads and never resizes or checks that list.
            ' The notification carries the name "NomberOfParallel" rather than the property's own,
            ' so listeners filtering by name must match that string.
            If m_numberOfParallel = value Then Exit Property
            m_numberOfParallel = value
            ProjectChanged = True
            SomePropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NomberOfParallel"))
        End Set
    End Property
    Public Property CurrentParallel() As ParallelLoad
        Get
            Return Me.m_currentParallel
        End Get
        Set(ByVal value As ParallelLoad)
            ' Because the field is WithEvents, assigning here unhooks the previous item's
            ' PropertyChanged and hooks the new one's; Nothing stops relaying for parallel loads.
            ' Items that are only in the list are never listened to.
            Me.m_currentParallel = value
        End Set
    End Property
    'Perpendicular Load
    Public Property NumberOfPerpendicular() As Integer
        Get
            Return Me.m_numberOfPerpendicular
        End Get
        Set(ByVal value As Integer)
            If m_numberOfPerpendicular = value Then Exit Property
            ProjectChanged = True
            m_numberOfPerpendicular = value
            ' Calls the handler directly with Me as sender, so the sender of PropertyUpdated is
            ' this object for count changes but the load itself for changes relayed from a load.
            SomePropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NumberOfPerpendicular"))
        End Set
    End Property
    Public Property CurrentPerpendicular() As PerpendicularLoad
        Get
            Return Me.m_currentPerpendicular
        End Get
        Set(ByVal value As PerpendicularLoad)
            Me.m_currentPerpendicular = value
        End Set
    End Property
    'Point Load
    Public Property NumberOfPoint() As Integer
        Get
            Return Me.m_numberOfPoint
        End Get
        Set(ByVal value As Integer)
            If m_numberOfPoint = value Then Exit Property
            ProjectChanged = True
            m_numberOfPoint = value
            SomePropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NumberOfPoint"))
        End Set
    End Property
    Public Property CurrentPoint() As PointLoading
        Get
            Return Me.m_currentPoint
        End Get
        Set(ByVal value As PointLoading)
            Me.m_currentPoint = value
        End Set
    End Property

    '== Get set
    Public Property UDL() As UdlLoad
        Get
            Return Me.m_udlLoad
        End Get
        Set(ByVal value As UdlLoad)
            ' Replacing the uniform load rebinds the WithEvents handler to the new object.
            Me.m_udlLoad = value
        End Set
    End Property
    Public Property ParallelLoads() As List(Of ParallelLoad)
        Get
            Return Me.m_parallelLoad
        End Get
        Set(ByVal value As List(Of ParallelLoad))
            ' Replacing the list leaves CurrentParallel and NumberOfParralel untouched.
            Me.m_parallelLoad = value
        End Set
    End Property
    Public Property PerpendicularLoads() As List(Of PerpendicularLoad)
        Get
            Return Me.m_perpendisularLoad
        End Get
        Set(ByVal value As List(Of PerpendicularLoad))
            Me.m_perpendisularLoad = value
        End Set
    End Property
    Public Property PointLoads() As List(Of PointLoading)
        Get
            Return Me.m_pointLoad
        End Get
        Set(ByVal value As List(Of PointLoading))
            Me.m_pointLoad = value
        End Set
    End Property

    Private Sub SomePropertyChanged(ByVal Sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_udlLoad.PropertyChanged, m_currentParallel.PropertyChanged, m_currentPerpendicular.PropertyChanged, m_currentPoint.PropertyChanged
        RaiseEvent PropertyUpdated(Sender, e)
    End Sub



End Class
