' Defines the object model that XmlSerializer reads from and writes to an XML document whose root
' element is "Defaults". SciDefaults holds a list of design codes plus a block of general
' defaults. Lookups go down a hierarchy: SciDefaults finds a DesignCode, which finds a Locale,
' concrete type or reinforcement type. A Locale finds a Profile, a Profile finds a Grade, and a
' Reinforcement finds a fire design method. Each lookup returns the first match by string or
' integer equality, and Nothing when its list is Nothing or nothing matches; most numeric defaults
' are kept as strings for callers to parse.
Imports System.Xml.Serialization
Imports SCI.RPU.Client

<XmlRoot("Defaults")>
Public Class SciDefaults
    ''' <summary>
    ''' Without XmlArrayItem, each entry is written as a DesignCode element inside a DesignCodesList
    ''' element. It stays Nothing unless the XML supplies it, which is why GetDesignCode checks it
    ''' first.
    ''' </summary>
    Public DesignCodesList As List(Of DesignCode)
    ''' <summary>
    ''' Held as a plain string so it can be passed straight to GetDesignCode.
    ''' </summary>
    <XmlAttribute()> Public DefaultDesignCode As String
    Public GeneralDefault As GeneralDefaultsValues

    ''' <summary>
    ''' Scans in list order and returns the earliest match, so duplicate names resolve to the first
    ''' entry. VB string equality treats Nothing and "" as equal, so a Nothing name matches an entry
    ''' whose Name is empty or missing.
    ''' </summary>
    Public Function GetDesignCode(ByVal name As String) As DesignCode
        If DesignCodesList Is Nothing Then Return Nothing

        For i As Integer = 0 To DesignCodesList.Count - 1
            Dim d As DesignCode = DesignCodesList(i)
            If d.Name = name Then Return d
        Next
        Return Nothing
    End Function
End Class

''' <summary>
''' One design code's defaults. Locale, concrete and reinforcement lookups hang off it, and it is
''' reached through SciDefaults.GetDesignCode.
''' </summary>
Public Class DesignCode
    <XmlAttribute()> Public Property Name As String
    <XmlAttribute()> Public Property Value As Integer
    Public LocalesList As List(Of Locale)
    <XmlAttribute()> Public Property DefaultLocale As String
    Public ConcereteDefaultValues As List(Of ConcreteTypes)
    Public ReinforcementDefaults As Mesh
    Public BarDefaults As BarDefaultData
    Public ShearMethodDefaults As ShearMethod
    Public PartialLoadFactorsDefaults As PartialLoadDefaultData


    ''' <summary>
    ''' First Locale whose Name equals name, or Nothing if LocalesList was never populated or holds
    ''' no match.
    ''' </summary>
    Public Function GetLocale(ByVal name As String) As Locale
        If LocalesList Is Nothing Then Return Nothing
        For i As Integer = 0 To LocalesList.Count - 1
            Dim l As Locale = LocalesList(i)
            If l.Name = name Then Return l
        Next
        Return Nothing
    End Function
    Public Function GetConcrete(ByVal type As String) As ConcreteTypes
        If ConcereteDefaultValues Is Nothing Then Return Nothing

        For i As Integer = 0 To ConcereteDefaultValues.Count - 1
            Dim t As ConcreteTypes = ConcereteDefaultValues(i)
            If t.Name = type Then Return t
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps each concrete type, in order, to the first entry of types whose DisplayValue equals its
    ''' Name. An unmatched name adds Nothing, so the result always has one item per concrete type.
    ''' For example, names "A","B" against types holding only "A" gives {A, Nothing}. Both
    ''' ConcereteDefaultValues and types must be non-Nothing here.
    ''' </summary>
    Public Function GetConcreteTypes(ByVal types As List(Of EnumType)) As List(Of EnumType)
        Dim ct As New List(Of EnumType)
        For Each ctx As ConcreteTypes In ConcereteDefaultValues
            ct.Add(types.FirstOrDefault(Function(c) c.DisplayValue = ctx.Name))
        Next
        Return ct
    End Function
    ''' <summary>
    ''' Matches on DisplayValue. Only the Mesh is checked for Nothing, because Mesh's constructor
    ''' creates ReinforcementTypeList.
    ''' </summary>
    Public Function GetReinforcementType(ByVal name As String) As Reinforcement
        If ReinforcementDefaults Is Nothing Then Return Nothing
        For i As Integer = 0 To ReinforcementDefaults.ReinforcementTypeList.Count - 1
            Dim l As Reinforcement = ReinforcementDefaults.ReinforcementTypeList(i)
            If l.DisplayValue = name Then Return l
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Integer overload matching Reinforcement.Value, the same type as
    ''' Mesh.DefaultReinforcementType. It uses the same first-match scan as the name overload.
    ''' </summary>
    Public Function GetReinforcementType(ByVal v As Integer) As Reinforcement
        If ReinforcementDefaults Is Nothing Then Return Nothing
        For i As Integer = 0 To ReinforcementDefaults.ReinforcementTypeList.Count - 1
            Dim l As Reinforcement = ReinforcementDefaults.ReinforcementTypeList(i)
            If l.Value = v Then Return l
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' True only for these two exact names. Or evaluates both comparisons, which has no side
    ''' effects here.
    ''' </summary>
    Public Function IsECOrASNZS() As Boolean
        If Name = "Eurocode" Or Name = "AS/NZS 2327" Then Return True
        Return False
    End Function
End Class
''' <summary>
''' Yield stress is stored as text and left for callers to parse.
''' </summary>
Public Class BarDefaultData
    <XmlAttribute()> Public BarYieldStree As String
End Class
Public Class PartialLoadDefaultData
    <XmlAttribute()> Public FireLoad As String
    <XmlAttribute()> Public SuperimposedLoad As String
End Class

''' <summary>
''' The parameterless constructor is what XmlSerializer uses and leaves ProfileList Nothing. The
''' three-argument constructor starts with an empty list, which GetProfile treats the same as no
''' match.
''' </summary>
Public Class Locale
    <XmlAttribute()> Public Property Name As String
    <XmlAttribute()> Public Property DefaultProfile As String
    <XmlAttribute()> Public Property Value As Integer
    Public ProfileList As List(Of Profile)
    Sub New()
    End Sub
    Sub New(ByVal name As String, ByVal v As Integer, defaultprof As String)
        Me.Name = name
        Me.Value = v
        Me.DefaultProfile = defaultprof
        ProfileList = New List(Of Profile)
    End Sub
    ''' <summary>
    ''' First Profile with an equal Name, or Nothing.
    ''' </summary>
    Public Function GetProfile(ByVal name As String) As Profile
        If ProfileList Is Nothing Then Return Nothing
        For i As Integer = 0 To ProfileList.Count - 1
            Dim p As Profile = ProfileList(i)
            If p.Name = name Then Return p
        Next
        Return Nothing
    End Function
End Class
''' <summary>
''' A grade and its allowed thicknesses, all held as strings.
''' </summary>
Public Class Grade
    <XmlAttribute()> Public Property Name As String
    ''' <summary>
    ''' Each thickness is written as a Thickness element inside the ThicknessList element.
    ''' </summary>
    <XmlArrayItem("Thickness")> Public ThicknessList As List(Of String)
    <XmlAttribute()> Public Property DefaultThickness As String
    Sub New()
    End Sub
    Sub New(ByVal name As String, ByVal thk As String)
        Me.Name = name
        Me.DefaultThickness = thk
        Me.ThicknessList = New List(Of String)
    End Sub
End Class
''' <summary>
''' A profile with its grades and default grade. Grades are looked up through GetGradeByName.
''' </summary>
Public Class Profile
    <XmlAttribute()> Public Property Name As String
    <XmlAttribute()> Public Property DefaultGrade As String
    <XmlArrayItem("Grade")> Public GradeList As List(Of Grade)
    <XmlAttribute()> Public Property SlabDepth As String 'newly added
    Sub New()
    End Sub
    Sub New(ByVal name As String, ByVal g As String, ByVal thk As String, ByVal d As String)
        Me.Name = name
        Me.DefaultGrade = g
        Me.GradeList = New List(Of Grade)
        Me.SlabDepth = d
    End Sub
    ''' <summary>
    ''' Captures a name so PredicateFunction can be passed as a Predicate(Of FireDesignMethod) that
    ''' matches on DisplayValue.
    ''' </summary>
    Class FireDesignMethodPredicateClass
        Private fireDesignMethodName As String
        Sub New(ByVal name As String)
            fireDesignMethodName = name
        End Sub
        Public Function PredicateFunction(ByVal fo As FireDesignMethod) As Boolean
            Return fo.DisplayValue = fireDesignMethodName
        End Function
    End Class

    ''' <summary>
    ''' Captures a grade name so PredicateFunction can serve as the Predicate(Of Grade) for
    ''' List.Find in GetGradeByName.
    ''' </summary>
    Class PredicateClass
        Private gradeName As String
        Sub New(ByVal name As String)
            gradeName = name
        End Sub
        Public Function PredicateFunction(ByVal bo As Grade) As Boolean
            Return bo.Name = gradeName
        End Function
    End Class
    ''' <summary>
    ''' List.Find returns the first grade the predicate accepts, or Nothing when none does, matching
    ''' the other lookups.
    ''' </summary>
    Public Function GetGradeByName(ByVal g As String) As Grade
        If GradeList Is Nothing Then Return Nothing

        Dim pc As New PredicateClass(g)
        Return GradeList.Find(AddressOf pc.PredicateFunction)
    End Function
End Class
''' <summary>
''' Defaults for one concrete type, found by DesignCode.GetConcrete through Name. Densities and
''' ratios are kept as strings.
''' </summary>
Public Class ConcreteTypes
    <XmlAttribute()> Public Name As String
    <XmlAttribute()> Public DefaultGrade As String
    ''' <summary>
    ''' Allowed grade names, each written as a Grade element.
    ''' </summary>
    <XmlArrayItem("Grade")> Public GradeList As List(Of String)
    <XmlAttribute()> Public WetDensity As String
    <XmlAttribute()> Public DryDensity As String
    <XmlAttribute()> Public ModularRatio As String

    <XmlAttribute()> Public ModularRatio_L As String
    <XmlAttribute()> Public ModularRatio_S As String
    Sub New()
    End Sub
    Sub New(ByVal t As String)
        Me.Name = t
        Me.GradeList = New List(Of String)
    End Sub
End Class
''' <summary>
''' Reinforcement options for a design code. The constructor always creates the list, so the lookups
''' in DesignCode only check the Mesh itself.
''' </summary>
Public Class Mesh
    <XmlAttribute()> Public DefaultReinforcementType As Integer
    <XmlArrayItem("ReinforcementType")> Public ReinforcementTypeList As List(Of Reinforcement)
    <XmlAttribute()> Public MeshYieldStress As String 'added new property
    Sub New()
        Me.ReinforcementTypeList = New List(Of Reinforcement)
    End Sub
End Class
''' <summary>
''' A reinforcement option identified both by display text and by integer Value. Each one carries
''' its own fire design defaults.
''' </summary>
Public Class Reinforcement

    <XmlAttribute()> Public Property DisplayValue As String
    <XmlAttribute()> Public Property Value As Integer
    Public FireDesignDefaults As FireDesign
    ''' <summary>
    ''' Creating FireDesign here means a new instance always has a FireDesignMethodList to scan.
    ''' </summary>
    Sub New()
        FireDesignDefaults = New FireDesign
    End Sub
    ''' <summary>
    ''' First method whose DisplayValue equals name. A missing FireDesign gives Nothing instead of
    ''' an exception.
    ''' </summary>
    Public Function GetFireDesignMethod(ByVal name As String) As FireDesignMethod
        If FireDesignDefaults Is Nothing Then Return Nothing
        For i As Integer = 0 To FireDesignDefaults.FireDesignMethodList.Count - 1
            Dim l As FireDesignMethod = FireDesignDefaults.FireDesignMethodList(i)
            If l.DisplayValue = name Then Return l
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Integer overload matching FireDesignMethod.Value, the same type as
    ''' FireDesign.DefaultFireDesignMethod.
    ''' </summary>
    Public Function GetFireDesignMethod(ByVal v As Integer) As FireDesignMethod
        If FireDesignDefaults Is Nothing Then Return Nothing
        For i As Integer = 0 To FireDesignDefaults.FireDesignMethodList.Count - 1
            Dim l As FireDesignMethod = FireDesignDefaults.FireDesignMethodList(i)
            If l.Value = v Then Return l
        Next
        Return Nothing
    End Function
End Class
Public Class FireDesign
    <XmlAttribute()> Public DefaultFireDesignMethod As Integer
    Public FireDesignMethodList As List(Of FireDesignMethod)
    Sub New()
        Me.FireDesignMethodList = New List(Of FireDesignMethod)
    End Sub
End Class
''' <summary>
''' A fire design method and its allowed resistance periods, kept as strings.
''' </summary>
Public Class FireDesignMethod
    <XmlAttribute()> Public Property DisplayValue As String
    <XmlAttribute()> Public Property Value As Integer
    <XmlAttribute()> Public Property DefaultFireResistancePeriod As String
    <XmlArrayItem("FireResistancePeriod")> Public FireResistancePeriodList As List(Of String)
    Sub New()
        Me.FireResistancePeriodList = New List(Of String)
    End Sub
End Class
''' <summary>
''' Longitudinal shear options as EnumType entries. DefaultLongitudinalShearMethod is an integer
''' comparable with EnumType.Value.
''' </summary>
Public Class ShearMethod
    <XmlAttribute()> Public DefaultLongitudinalShearMethod As Integer
    <XmlArrayItem("LongitudinalShearMethod")> Public LongitudinalShearMethodList As List(Of EnumType)
    Sub New()
        Me.LongitudinalShearMethodList = New List(Of EnumType)
    End Sub
End Class

''' <summary>
''' Each section is created in its field initializer, so a newly constructed instance has every
''' section present, with empty lists where a section's constructor makes them.
''' </summary>
Public Class GeneralDefaultsValues
    Public SpanDefaults As New SpanDefaultsValues
    Public ConcreteDefaults As New ConcreteDefaultsValues
    Public StudDefaults As New StudDefaultsValues
    Public BarDefaults As New BarDefaultsValues
    Public ReinforcementDefaults As New ReinforcementDefaultsValues
    Public UDLLoadingDefaults As New UDLLoadingDefaultValues
    Public ParallelLoadingDefaults As New ParallelLoadingDefaultValues
    Public PerpendicularLoadingDefaults As New PerpendicularLoadingDefaultValues
    Public PointLoadingDefaults As New PointLoadingDefaultValues
    Public FireDesignDefault As New FireDesignDefaultValues
    Public DeflectionLimitDefaults As New DeflectionLimitDefaultValues
    Public VariationsDefaults As New VariationsDefaultValues
    ''' <summary>
    ''' Each entry is written as a FireData element.
    ''' </summary>
    <XmlArrayItem("FireData")> Public FireDataList As List(Of String) = New List(Of String)
End Class

''' <summary>
''' Span options. Each Default* integer pairs with the Value of an entry in the matching list, and
''' the constructor creates all three lists empty.
''' </summary>
Public Class SpanDefaultsValues
    <XmlAttribute()> Public DefaultType As Integer
    <XmlArrayItem("Type")> Public TypeList As List(Of EnumType)
    <XmlAttribute()> Public DefaultConType As Integer
    <XmlArrayItem("ConType")> Public ConTypeList As List(Of EnumType)
    <XmlAttribute()> Public Length1 As String
    <XmlAttribute()> Public Length2 As String
    <XmlAttribute()> Public SupportWidth As String
    <XmlAttribute()> Public DefaultNumOfProps As Integer
    <XmlArrayItem("NumOfProps")> Public NumOfPropsList As List(Of EnumType)
    <XmlAttribute()> Public PropWidth As String
    Sub New()
        TypeList = New List(Of EnumType)
        NumOfPropsList = New List(Of EnumType)
        ConTypeList = New List(Of EnumType)
    End Sub
End Class
''' <summary>
''' The three lists share the item name "Type" but are separate XML elements, so they never mix.
''' </summary>
Public Class ConcreteDefaultsValues
    <XmlArrayItem("Type")> Public TypesList As List(Of EnumType)
    <XmlArrayItem("Type")> Public ConcreteSpanTypeListFull As List(Of EnumType)
    <XmlArrayItem("Type")> Public ConcreteSpanTypeListCut As List(Of EnumType)
    <XmlAttribute()> Public DefaultType As Integer
    <XmlAttribute()> Public DefaultSpanType As Integer
    Sub New()
        TypesList = New List(Of EnumType)
        ConcreteSpanTypeListFull = New List(Of EnumType)
        ConcreteSpanTypeListCut = New List(Of EnumType)
    End Sub
    ''' <summary>
    ''' First entry of TypesList whose Value equals v, or Nothing.
    ''' </summary>
    Public Function GetConcrete(ByVal v As Integer) As EnumType
        If TypesList Is Nothing Then Return Nothing
        For i As Integer = 0 To TypesList.Count - 1
            Dim e As EnumType = TypesList(i)
            If e.Value = v Then Return e
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Indexes by position instead of searching. With f True, v is a zero-based index into the full
    ''' list; with f False, v is one-based into the cut list. For example, v=2 returns the third
    ''' full entry or the second cut entry. An index out of range throws
    ''' ArgumentOutOfRangeException, which includes v=0 when f is False.
    ''' </summary>
    Public Function GetConcreteSpanType(ByVal v As Integer, ByVal f As Boolean) As EnumType
        If f Then
            If ConcreteSpanTypeListFull Is Nothing Then Return Nothing
            Return ConcreteSpanTypeListFull(v)
        Else
            If ConcreteSpanTypeListCut Is Nothing Then Return Nothing
            Return ConcreteSpanTypeListCut(v - 1)
        End If
    End Function
End Class
''' <summary>
''' Stud diameters as EnumType entries plus a list of account names. Rib count is held as a string.
''' </summary>
Public Class StudDefaultsValues
    <XmlArrayItem("Diameter")> Public DiametersList As List(Of EnumType)
    <XmlAttribute()> Public DefaultDiameter As Integer
    <XmlArrayItem("Account")> Public AccountsList As List(Of String)
    <XmlAttribute()> Public DefaultAccount As String
    <XmlAttribute()> Public NoOfRib As String
    Sub New()
        DiametersList = New List(Of EnumType)
        AccountsList = New List(Of String)
    End Sub
    ''' <summary>
    ''' First diameter whose Value equals value, or Nothing.
    ''' </summary>
    Public Function GetDiameter(ByVal value As Integer) As EnumType
        If DiametersList Is Nothing Then Return Nothing
        For i As Integer = 0 To DiametersList.Count - 1
            Dim e As EnumType = DiametersList(i)
            If e.Value = value Then Return e
        Next
        Return Nothing
    End Function

End Class
''' <summary>
''' Two separate diameter lists, each with its own integer default matching an EnumType.Value.
''' </summary>
Public Class BarDefaultsValues
    <XmlArrayItem("BSDiameter")> Public BSDiametersList As List(Of EnumType)
    <XmlArrayItem("ECDiameter")> Public ECDiametersList As List(Of EnumType)
    <XmlAttribute()> Public DefaultBSDiameter As Integer
    <XmlAttribute()> Public DefaultECDiameter As Integer
    <XmlAttribute()> Public AxisDistance As String
    Sub New()
        BSDiametersList = New List(Of EnumType)
        ECDiametersList = New List(Of EnumType)
    End Sub
End Class
''' <summary>
''' Mesh types use MeshEnumType, whose Value is a string, so DefaultType and DefaultNZType are
''' strings too. DefaultLayer is an integer for the EnumType layer list.
''' </summary>
Public Class ReinforcementDefaultsValues
    <XmlArrayItem("Type")> Public TypeList As List(Of MeshEnumType)
    <XmlArrayItem("TypeNZ")> Public TypeNZList As List(Of MeshEnumType)
    <XmlAttribute()> Public DefaultType As String
    <XmlAttribute()> Public DefaultNZType As String
    <XmlArrayItem("Layer")> Public LayerList As List(Of EnumType)
    <XmlAttribute()> Public DefaultLayer As Integer
    <XmlAttribute()> Public Cover As String
    <XmlArrayItem("Dosage")> Public DosageList As List(Of String)
    <XmlAttribute()> Public DefaultDosage As String
    Sub New()
        TypeList = New List(Of MeshEnumType)
        TypeNZList = New List(Of MeshEnumType)
        LayerList = New List(Of EnumType)
        DosageList = New List(Of String)
    End Sub
End Class
''' <summary>
''' Uniform load defaults, all held as strings.
''' </summary>
Public Class UDLLoadingDefaultValues
    <XmlAttribute()> Public ImposedLoad As String
    <XmlAttribute()> Public Ceiling_Services As String
    <XmlAttribute()> Public Finishes As String
    <XmlAttribute()> Public Partitions As String
    <XmlAttribute()> Public ScreedDepth As String
    <XmlAttribute()> Public ScreedDensity As String

End Class
Public Class ParallelLoadingDefaultValues
    <XmlAttribute()> Public NumberOfParallel As String
    <XmlAttribute()> Public SuperDeadComponent As String
    <XmlAttribute()> Public LiveComponent As String
    <XmlAttribute()> Public Width As String
    <XmlAttribute()> Public StartDistance As String
    <XmlAttribute()> Public EndDistance As String
    <XmlAttribute()> Public ThicknessOfFinishes As String

End Class

Public Class PerpendicularLoadingDefaultValues
    <XmlAttribute()> Public NumberOfPerpendicular As String
    <XmlAttribute()> Public SuperDeadComponent As String
    <XmlAttribute()> Public LiveComponent As String
    <XmlAttribute()> Public Width As String
    <XmlAttribute()> Public Location As String
    <XmlAttribute()> Public ThicknessOfFinishes As String
End Class

Public Class PointLoadingDefaultValues
    <XmlAttribute()> Public NumberOfPoint As String
    <XmlAttribute()> Public SuperDeadComponent As String
    <XmlAttribute()> Public LiveComponent As String
    <XmlAttribute()> Public Width As String
    <XmlAttribute()> Public Location As String
    <XmlAttribute()> Public Length As String
    <XmlAttribute()> Public ThicknessOfFinishes As String
End Class

''' <summary>
''' The constructor leaves ProportionOfLiveload Nothing. A caller must run SetDefaults to get "0"
''' when the XML omits the attribute.
''' </summary>
Public Class FireDesignDefaultValues
    <XmlAttribute()> Public ProportionOfLiveload As String
    Sub New()

    End Sub
    Public Sub SetDefaults()
        ProportionOfLiveload = "0"
    End Sub
End Class
''' <summary>
''' Like FireDesignDefaultValues, the limit stays Nothing until SetDefaults assigns "5".
''' </summary>
Public Class VariationsDefaultValues
    <XmlAttribute()> Public NaturalFrequencyLimit As String


    Sub New()

    End Sub
    Public Sub SetDefaults()
        NaturalFrequencyLimit = "5"
    End Sub
End Class
''' <summary>
''' Deflection limits in span-based and absolute pairs for each stage, all as strings.
''' </summary>
Public Class DeflectionLimitDefaultValues
    <XmlAttribute()> Public ConstructionStage_Span As String
    <XmlAttribute()> Public ConstructionStage_Absolute As String
    <XmlAttribute()> Public ConstructionStageNp_Span As String
    <XmlAttribute()> Public ConstructionStageNp_Absolute As String
    <XmlAttribute()> Public ImposedLoad_Span As String
    <XmlAttribute()> Public ImposedLoad_Absolute As String
    <XmlAttribute()> Public TotalLoad_Span As String
    <XmlAttribute()> Public TotalLoad_Absolute As String


End Class
''' <summary>
''' A display string paired with an integer. Value is the key that the lookup methods and Default*
''' integers match against.
''' </summary>
Public Class EnumType

    <XmlAttribute()> Public Property DisplayValue As String
    Private m_Value As Integer
    Sub New()

    End Sub
    ''' <summary>
    ''' Fills the backing field directly, which is the same as setting Value.
    ''' </summary>
    Sub New(ByVal d As String, ByVal v As Integer)
        DisplayValue = d
        m_Value = v
    End Sub
    ''' <summary>
    ''' Exposed as a property with XmlAttribute so XmlSerializer writes and restores the private
    ''' m_Value.
    ''' </summary>
    <XmlAttribute()> Public Property Value As Integer
        Get
            Return m_Value
        End Get
        Set(value As Integer)
            m_Value = value
        End Set
    End Property

End Class

''' <summary>
''' Like EnumType, but Value is a string and it adds a second display text, diameter, area and
''' supported layers.
''' </summary>
Public Class MeshEnumType
    <XmlAttribute()> Public Property DisplayValue As String
    <XmlAttribute()> Public Property DisplayValue2 As String
    <XmlAttribute()> Public Property Value As String
    ''' <summary>
    ''' XmlSerializer writes Double attributes in culture-invariant form, so a value such as 8.5
    ''' round-trips regardless of locale.
    ''' </summary>
    <XmlAttribute()> Public Property Diameter As Double 'diameter property added
    <XmlAttribute()> Public Property Area As Double 'area of reinforcement property added
    <XmlAttribute()> Public Property SupportedLayers As String
    Sub New()

    End Sub
    ''' <summary>
    ''' Converts the integer to text with CStr, so v=7 stores Value "7".
    ''' </summary>
    Sub New(ByVal d As String, ByVal v As Integer)
        DisplayValue = d
        Value = CStr(v)
    End Sub

End Class
