''' <summary>
''' The uniform loads (kN/m²) and the screed (depth mm, density kN/m³).
''' </summary>
Public Class UdlLoad
    Inherits ObjectPropertyChanged
    ''' <summary>
    ''' The six values are in the order of the properties below. Each setter goes through SetField,
    ''' so assigning an equal value neither marks the project changed nor raises a notification.
    ''' </summary>
    Private m_ilo, m_sfi, m_ilp, m_scs, m_hs, m_rhoS As Double

    Public Sub New()
        With ProjectManager.Defaults.GeneralDefault.UDLLoadingDefaults
            m_ilo = Double.Parse(.ImposedLoad)
            m_sfi = Double.Parse(.Finishes)
            m_ilp = Double.Parse(.Partitions)
            m_scs = Double.Parse(.Ceiling_Services)
            m_hs = Double.Parse(.ScreedDepth)
            m_rhoS = Double.Parse(.ScreedDensity)
        End With
    End Sub
    Public Property ILoad_Ilo As Double
        Get
            Return m_ilo
        End Get
        Set(value As Double)
            ' Unlike the other load classes, these notifications use the property's own name with
            ' no number appended.
            SetField(m_ilo, value, "ILoad_Ilo")
        End Set
    End Property
    Public Property ILoad_Sfi As Double
        Get
            Return m_sfi
        End Get
        Set(value As Double)
            SetField(m_sfi, value, "ILoad_Sfi")
        End Set
    End Property
    Public Property ILoad_Ilp As Double
        Get
            Return m_ilp
        End Get
        Set(value As Double)
            SetField(m_ilp, value, "ILoad_Ilp")
        End Set
    End Property
    Public Property ILoad_Scs As Double
        Get
            Return m_scs
        End Get
        Set(value As Double)
            SetField(m_scs, value, "ILoad_Scs")
        End Set
    End Property
    Public Property Slab_hs As Double
        Get
            Return m_hs
        End Get
        Set(value As Double)
            SetField(m_hs, value, "Slab_hs")
        End Set
    End Property
    Public Property Slab_RhoS As Double
        Get
            Return m_rhoS
        End Get
        Set(value As Double)
            SetField(m_rhoS, value, "Slab_RhoS")
        End Set
    End Property
End Class

''' <summary>
''' A line load along the span (kN/m), width b0 and finishes thickness tf in mm, from loadStart
''' to loadEnd (mm from the left-hand support). Changes are notified under names ending in the
''' load's Number, e.g. "ParallelWidth2", which validation reads back for the current load.
''' </summary>
Public Class ParallelLoad
    Inherits ObjectPropertyChanged
    ''' <summary>
    ''' These fields are filled from the parallel-load defaults, so each new load starts as a copy
    ''' of them.
    ''' </summary>
    Private m_dead, m_live, m_b0, m_tf, m_start, m_end As Double

    ''' <summary>
    ''' Number is a plain auto-property and raises nothing itself. It only takes effect in the names
    ''' of later notifications, so it must be set before the setters are used. For example, with
    ''' Number 3, setting Parallel_loadEnd notifies "ParallelEndDistance3"; left at 0, it notifies
    ''' "ParallelEndDistance0".
    ''' </summary>
    Public Property Number As Integer
    ''' <summary>
    ''' Start and end are taken as the defaults give them; their order is not imposed here.
    ''' </summary>
    Public Sub New()
        With ProjectManager.Defaults.GeneralDefault.ParallelLoadingDefaults
            m_dead = Double.Parse(.SuperDeadComponent)
            m_live = Double.Parse(.LiveComponent)
            m_b0 = Double.Parse(.Width)
            m_tf = Double.Parse(.ThicknessOfFinishes)
            m_start = Double.Parse(.StartDistance)
            m_end = Double.Parse(.EndDistance)
        End With
    End Sub
    Public Property Parallel_dead As Double
        Get
            Return m_dead
        End Get
        Set(value As Double)
            ' The notification names do not follow the property names. Parallel_dead notifies as
            ' "ParallelDeadComponent", and the listeners match on that form.
            SetField(m_dead, value, "ParallelDeadComponent" & Number)
        End Set
    End Property
    Public Property Parallel_live As Double
        Get
            Return m_live
        End Get
        Set(value As Double)
            SetField(m_live, value, "ParallelLiveComponent" & Number)
        End Set
    End Property
    Public Property Parallel_b0 As Double
        Get
            Return m_b0
        End Get
        Set(value As Double)
            SetField(m_b0, value, "ParallelWidth" & Number)
        End Set
    End Property
    Public Property Parallel_tf As Double
        Get
            Return m_tf
        End Get
        Set(value As Double)
            ' Finishes thickness is notified as "ParallelThickness", not under the defaults'
            ' ThicknessOfFinishes name.
            SetField(m_tf, value, "ParallelThickness" & Number)
        End Set
    End Property
    Public Property Parallel_loadStart As Double
        Get
            Return m_start
        End Get
        Set(value As Double)
            SetField(m_start, value, "ParallelStartDistance" & Number)
        End Set
    End Property
    Public Property Parallel_loadEnd As Double
        Get
            Return m_end
        End Get
        Set(value As Double)
            SetField(m_end, value, "ParallelEndDistance" & Number)
        End Set
    End Property
End Class

''' <summary>
''' A line load across the span (kN/m) at x mm from the left-hand support, b0 wide. Its names
''' start with a lower-case "perpendicular", as validation expects.
''' </summary>
Public Class PerpendicularLoad
    Inherits ObjectPropertyChanged
    ''' <summary>
    ''' There is a single position x instead of a start and end, because the load lies at one point
    ''' along the span.
    ''' </summary>
    Private m_dead, m_live, m_b0, m_tf, m_x As Double

    Public Property Number As Integer
    Public Sub New()
        With ProjectManager.Defaults.GeneralDefault.PerpendicularLoadingDefaults
            m_dead = Double.Parse(.SuperDeadComponent)
            m_live = Double.Parse(.LiveComponent)
            m_b0 = Double.Parse(.Width)
            m_tf = Double.Parse(.ThicknessOfFinishes)
            m_x = Double.Parse(.Location)
        End With
    End Sub
    Public Property Perpendicular_dead As Double
        Get
            Return m_dead
        End Get
        Set(value As Double)
            ' A listener that matches names case-sensitively and looks for a capital
            ' "Perpendicular" would receive none of these.
            SetField(m_dead, value, "perpendicularDeadComponent" & Number)
        End Set
    End Property
    Public Property Perpendicular_live As Double
        Get
            Return m_live
        End Get
        Set(value As Double)
            SetField(m_live, value, "perpendicularLiveComponent" & Number)
        End Set
    End Property
    Public Property Perpendicular_b0 As Double
        Get
            Return m_b0
        End Get
        Set(value As Double)
            SetField(m_b0, value, "perpendicularWidth" & Number)
        End Set
    End Property
    Public Property Perpendicular_tf As Double
        Get
            Return m_tf
        End Get
        Set(value As Double)
            SetField(m_tf, value, "perpendicularThickness" & Number)
        End Set
    End Property
    Public Property Perpendicular_x As Double
        Get
            Return m_x
        End Get
        Set(value As Double)
            ' The position x is notified as "perpendicularLocation".
            SetField(m_x, value, "perpendicularLocation" & Number)
        End Set
    End Property
End Class

''' <summary>
''' A patch load (kN) b0 wide and length long, centred at location mm from the left-hand support.
''' </summary>
Public Class PointLoading
    Inherits ObjectPropertyChanged
    ''' <summary>
    ''' m_location is the centre of the patch and m_length its extent along the span, both in mm.
    ''' </summary>
    Private m_dead, m_live, m_b0, m_length, m_location, m_tf As Double

    Public Property Number As Integer
    Public Sub New()
        With ProjectManager.Defaults.GeneralDefault.PointLoadingDefaults
            m_dead = Double.Parse(.SuperDeadComponent)
            m_live = Double.Parse(.LiveComponent)
            m_b0 = Double.Parse(.Width)
            m_length = Double.Parse(.Length)
            m_location = Double.Parse(.Location)
            m_tf = Double.Parse(.ThicknessOfFinishes)
        End With
    End Sub
    Public Property Point_dead As Double
        Get
            Return m_dead
        End Get
        Set(value As Double)
            SetField(m_dead, value, "PointDeadComponent" & Number)
        End Set
    End Property
    Public Property Point_live As Double
        Get
            Return m_live
        End Get
        Set(value As Double)
            SetField(m_live, value, "PointLiveComponent" & Number)
        End Set
    End Property
    Public Property Point_b0 As Double
        Get
            Return m_b0
        End Get
        Set(value As Double)
            SetField(m_b0, value, "PointWidth" & Number)
        End Set
    End Property
    Public Property Point_length As Double
        Get
            Return m_length
        End Get
        Set(value As Double)
            SetField(m_length, value, "PointLength" & Number)
        End Set
    End Property
    Public Property Point_location As Double
        Get
            Return m_location
        End Get
        Set(value As Double)
            ' The notification name ends in the load's Number, the same pattern used by the
            ' parallel loads.
            SetField(m_location, value, "PointLocation" & Number)
        End Set
    End Property
    Public Property Point_tf As Double
        Get
            Return m_tf
        End Get
        Set(value As Double)
            SetField(m_tf, value, "PointThickness" & Number)
        End Set
    End Property
End Class

''' <summary>
''' The plan footprint of a load for the overlap check: Left to Right along the span, Bottom to Top
''' across it. A footprint with no width across (a perpendicular load) is a line, whose area is
''' its length.
''' </summary>
Public Class RectangleLoad
    ''' <summary>
    ''' No identifies which load a footprint belongs to. Intersection carries it over from the
    ''' left-hand operand.
    ''' </summary>
    Public ReadOnly No As Integer
    Public ReadOnly Top, Bottom, Left, Right As Double

    ''' <summary>
    ''' The arguments run top, bottom, left, right, so the across-span pair comes before the
    ''' along-span pair.
    ''' </summary>
    Public Sub New(ByVal no As Integer, ByVal top As Double, ByVal bottom As Double, ByVal left As Double, ByVal right As Double)
        Me.No = no
        Me.Top = top
        Me.Bottom = bottom
        Me.Left = left
        Me.Right = right
    End Sub
    ''' <summary>
    ''' Along the span the ranges must overlap (touching ends do not); across it touching counts.
    ''' </summary>
    Public Function Intersects(ByVal other As RectangleLoad) As Boolean
        ' For example, with A at 0–1000 along and B at 1000–2000 along, 1000 < 1000 is false, so
        ' they do not intersect. Across the span, A at 0–500 and B at 500–800 pass, because 0 ≤
        ' 800 and 500 ≤ 500.
        Return Left < other.Right AndAlso other.Left < Right AndAlso Bottom <= other.Top AndAlso other.Bottom <= Top
    End Function
    Public Function Intersection(ByVal other As RectangleLoad) As RectangleLoad
        ' The result is meaningful only when Intersects is true. For A = 0–1000 along by 0–500
        ' across and B = 600–1500 by 200–900, it gives Left 600, Right 1000, Bottom 200, Top 500.
        Return New RectangleLoad(No, Math.Min(Top, other.Top), Math.Max(Bottom, other.Bottom), Math.Max(Left, other.Left), Math.Min(Right, other.Right))
    End Function
    Public Function Area() As Double
        ' Length is clamped at zero, so a reversed along-span range adds nothing.
        Dim length As Double = Math.Max(0, Right - Left)
        ' For Left 2000, Right 2500 and Top = Bottom = 300, the area is 500. Two footprints that
        ' only touch across the span have an intersection with Top = Bottom, so its Area is their
        ' overlap length, not zero. For the 600–1000 by 200–500 intersection above, the area is
        ' 400 × 300 = 120000.
        Return If(Top = Bottom, length, length * Math.Max(0, Top - Bottom))
    End Function
    Public Function ExactMach(ByVal other As RectangleLoad) As Boolean
        ' All four edges are compared with exact Double equality, and No is not compared, so two
        ' loads with identical footprints match.
        Return Top = other.Top AndAlso Bottom = other.Bottom AndAlso Left = other.Left AndAlso Right = other.Right
    End Function
End Class
