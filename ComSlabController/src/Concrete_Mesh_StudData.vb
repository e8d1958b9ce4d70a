''' <summary>
''' Holds the user-editable input data for a composite slab: concrete, shear studs, mesh or fiber
''' reinforcement, and reinforcing bars, each in a class that raises change notifications through
''' its base. Each constructor seeds the fields from ProjectManager's general defaults, and
''' ResetCodeData and ResetLocaleData pull values from the current design code and locale, so
''' ProjectManager must have these set before any instance is made. Several of the reset methods do
''' nothing. Setters compare against the stored value and set ProjectManager.ProjectChanged when it
''' differs, and most also call NotifyProperty. ConcreteData can also derive AS/NZS modular ratios
''' from its grade and dry density.
''' </summary>
Public Class ConcreteData
    Inherits ObjectPropertyChanged
    Private m_Slab_Class As String
    Private m_Slab_Type As Integer
    Private m_Slab_h As Double
    Private m_Slab_alpha As Double
    Private m_Slab_alpha_L As Double
    Private m_Slab_alpha_S As Double
    Private m_Slab_rhoW As Double
    Private m_Slab_rhoD As Double
    ''' <summary>
    ''' Exposed as Auto_modular_ratio; this class only stores the flag and does not itself switch
    ''' between stored and calculated ratios.
    ''' </summary>
    Private m_Auto_Caclulate_Modular_Ratio As Boolean

    Public Sub New()
        ' The type must be set before ResetCodeData runs, because ResetCodeData uses it to find
        ' the concrete entry for the current code.
        m_Slab_Type = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.DefaultType
        ResetCodeData()
    End Sub
    Public Sub ResetCodeData()
        ' The concrete is looked up by the display value of the default entry for m_Slab_Type;
        ' grade, densities and modular ratio are then read from the current design code, and
        ' Double.Parse throws if any of those strings is not a number in the current culture.
        Dim concType As String = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete(m_Slab_Type).DisplayValue
        m_Slab_Class = ProjectManager.CurrentDesignCode.GetConcrete(concType).DefaultGrade
        m_Slab_rhoW = Double.Parse(ProjectManager.CurrentDesignCode.GetConcrete(concType).WetDensity)
        m_Slab_rhoD = Double.Parse(ProjectManager.CurrentDesignCode.GetConcrete(concType).DryDensity)
        m_Slab_alpha = Double.Parse(ProjectManager.CurrentDesignCode.GetConcrete(concType).ModularRatio)
        ' Slab depth comes from the current locale's default profile, not from the design code.
        m_Slab_h = Double.Parse(ProjectManager.CurrentLocal.GetProfile(ProjectManager.CurrentLocal.DefaultProfile).SlabDepth)
        m_Auto_Caclulate_Modular_Ratio = False
        ' Only under AS/NZS 2327 are the long- and short-term ratios loaded; under any other code
        ' m_Slab_alpha_L and m_Slab_alpha_S keep whatever they held before, which is zero on a new
        ' instance.
        If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            m_Slab_alpha_L = Double.Parse(ProjectManager.CurrentDesignCode.GetConcrete(concType).ModularRatio_L)
            m_Slab_alpha_S = Double.Parse(ProjectManager.CurrentDesignCode.GetConcrete(concType).ModularRatio_S)
        End If

    End Sub
    ''' <summary>
    ''' Does nothing; the locale-dependent slab depth is reset only by ResetCodeData.
    ''' </summary>
    Public Sub ResetLocaleData()
        Return
    End Sub
    Public Property Slab_Class() As String
        Get
            Return m_Slab_Class
        End Get
        Set(ByVal Value As String)
            ' Marks the project changed when the grade differs but raises no NotifyProperty, and
            ' assigns the value even when it is equal.
            If m_Slab_Class <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Slab_Class = Value
        End Set
    End Property

    Public Property Slab_Type() As Integer
        Get
            Return m_Slab_Type
        End Get
        Set(ByVal Value As Integer)
            ' This and the following Double and Boolean setters act only on a differing value:
            ' they mark the project changed, store the value and notify; an equal value is a
            ' no-op.
            If m_Slab_Type <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_Type = Value
                NotifyProperty("Slab_Type")
            End If
        End Set
    End Property
    Public Property Slab_h() As Double
        Get
            Return m_Slab_h
        End Get
        Set(ByVal Value As Double)
            If m_Slab_h <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_h = Value
                NotifyProperty("Slab_h")
            End If
        End Set
    End Property
    Public Property Slab_alpha() As Double
        Get
            Return m_Slab_alpha
        End Get
        Set(ByVal Value As Double)
            If m_Slab_alpha <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_alpha = Value
                NotifyProperty("Slab_alpha")
            End If
        End Set
    End Property
    Public Property Slab_alpha_L() As Double
        Get
            Return m_Slab_alpha_L
        End Get
        Set(ByVal Value As Double)
            If m_Slab_alpha_L <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_alpha_L = Value
                NotifyProperty("Slab_alpha_L")
            End If
        End Set
    End Property
    Public Property Slab_alpha_S() As Double
        Get
            Return m_Slab_alpha_S
        End Get
        Set(ByVal Value As Double)
            If m_Slab_alpha_S <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_alpha_S = Value
                NotifyProperty("Slab_alpha_S")
            End If
        End Set
    End Property
    Public Property Auto_modular_ratio() As Boolean
        Get
            Return m_Auto_Caclulate_Modular_Ratio
        End Get
        Set(ByVal Value As Boolean)
            If m_Auto_Caclulate_Modular_Ratio <> Value Then
                ProjectManager.ProjectChanged = True
                m_Auto_Caclulate_Modular_Ratio = Value
                NotifyProperty("Auto_modular_ratio")
            End If
        End Set
    End Property

    Public Property Slab_rhoW() As Double
        Get
            Return m_Slab_rhoW
        End Get
        Set(ByVal Value As Double)
            If m_Slab_rhoW <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_rhoW = Value
                NotifyProperty("Slab_rhoW")
            End If
        End Set
    End Property

    Public Property Slab_rhoD() As Double
        Get
            Return m_Slab_rhoD
        End Get
        Set(ByVal Value As Double)
            If m_Slab_rhoD <> Value Then
                ProjectManager.ProjectChanged = True
                m_Slab_rhoD = Value
                NotifyProperty("Slab_rhoD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derives the short-term ratio from the grade: the two characters at index 1 and 2 of
    ''' Slab_Class are parsed as fcm, so a class like "N32" gives 32, and a class shorter than three
    ''' characters or with non-digits there throws.
    ''' </summary>
    Public Function Calc_ASNZS_Slab_alpha_S()
        Dim Ecv As Double
        Dim fcm As Double = Double.Parse(Me.Slab_Class.Substring(1, 2))
        ' For fcm 32: 0.001875*32 = 0.06, 1.2875-0.06 = 1.2275, times 0.9 = 1.10475, times 32 is
        ' about 35.35, which is not over 40 and takes the Else branch; fcm 40 gives about 43.65
        ' and takes the first branch.
        Dim Ecm As Double = ((0.9 * (1.2875 - (0.001875 * fcm))) * fcm)

        ' The branch is chosen on Ecm, not fcm; both forms scale with Slab_rhoD raised to the
        ' power 1.5.
        If Ecm > 40 Then
            Ecv = Math.Pow(Slab_rhoD, 1.5) * (0.024 * Math.Sqrt(Ecm) + 0.12)
        Else
            Ecv = Math.Pow(Me.Slab_rhoD, 1.5) * 0.043 * Math.Sqrt(Ecm)
        End If
        ' The ratio is 200000 divided by Ecv, rounded to two decimals; a zero Slab_rhoD makes Ecv
        ' zero, and the Double division then yields infinity rather than an error.
        Return Math.Round(200000 / Ecv, 2)
    End Function
    Public Function Calc_ASNZS_Slab_alpha_L()
        ' Multiplies the already rounded short-term ratio by 4.61 and rounds again, so it inherits
        ' the grade-parsing rules of Calc_ASNZS_Slab_alpha_S; neither method stores its result, so
        ' a caller must assign it to Slab_alpha_L or Slab_alpha_S.
        Return Math.Round((Me.Calc_ASNZS_Slab_alpha_S()) * 4.61, 2)
    End Function
End Class

''' <summary>
''' Stud settings come only from the general defaults; both reset methods do nothing, so a change of
''' design code or locale leaves them as they are.
''' </summary>
Public Class StudsData
    Inherits ObjectPropertyChanged
    Private m_Stud_dia As Single
    Private m_Stud_use As String
    Private m_Stud_no As Integer

    Public Sub New()
        m_Stud_dia = ProjectManager.Defaults.GeneralDefault.StudDefaults.DefaultDiameter
        m_Stud_use = ProjectManager.Defaults.GeneralDefault.StudDefaults.DefaultAccount
        ' NoOfRib is parsed with Integer.Parse, which throws on a default string that is not an
        ' integer.
        m_Stud_no = Integer.Parse(ProjectManager.Defaults.GeneralDefault.StudDefaults.NoOfRib)

    End Sub
    Public Sub ResetCodeData()
        Return
    End Sub
    Public Sub ResetLocaleData()
        Return
    End Sub
    Public Property Stud_dia() As Single
        Get
            Return m_Stud_dia
        End Get
        Set(ByVal Value As Single)
            If m_Stud_dia <> Value Then
                ProjectManager.ProjectChanged = True
                m_Stud_dia = Value
                NotifyProperty("Stud_dia")
            End If
        End Set
    End Property

    Public Property Stud_no() As Integer
        Get
            Return m_Stud_no
        End Get
        Set(ByVal Value As Integer)
            ' Stud_no and Stud_use mark the project changed on a differing value but raise no
            ' notification, unlike Stud_dia.
            If m_Stud_no <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Stud_no = Value
        End Set
    End Property

    Public Property Stud_use() As String
        Get
            Return m_Stud_use
        End Get
        Set(ByVal Value As String)
            If m_Stud_use <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Stud_use = Value
        End Set
    End Property
End Class

''' <summary>
''' Mesh or fiber reinforcement settings drawn from the general defaults, the current design code
''' and the current locale.
''' </summary>
Public Class Mesh_Fiber_Data
    Inherits ObjectPropertyChanged

    Private m_Mesh_type As String

    Private m_Mesh_cover As Double
    Private m_Mesh_layer As Integer
    Private m_Mesh_py As Double
    Private m_Fiber_novomesh As Integer
    Private m_reinForcement As Integer
    Public Sub New()
        m_Mesh_cover = Double.Parse(ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.Cover)
        m_Mesh_layer = ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DefaultLayer
        m_Fiber_novomesh = Integer.Parse(ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DefaultDosage)
        ' Both resets run after the general defaults are set, so the code and locale values are in
        ' place when construction ends.
        ResetCodeData()
        ResetLocaleData()
    End Sub
    Public Sub ResetCodeData()
        ' Reinforcement type and mesh yield stress follow the design code; cover, layer and dosage
        ' stay as the general defaults set them.
        m_reinForcement = ProjectManager.CurrentDesignCode.ReinforcementDefaults.DefaultReinforcementType
        m_Mesh_py = Double.Parse(ProjectManager.CurrentDesignCode.ReinforcementDefaults.MeshYieldStress)
    End Sub
    Public Sub ResetLocaleData()

        ' The New Zealand default mesh type is used when the locale is New Zealand or the code is
        ' AS/NZS 2327; with Or, both sides are always evaluated.
        If ProjectManager.CurrentLocal.Name = "New Zealand" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            m_Mesh_type = ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DefaultNZType
        Else
            m_Mesh_type = ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DefaultType
        End If

    End Sub
    ''' <summary>
    ''' Unlike the other setters, this neither marks the project changed nor notifies.
    ''' </summary>
    Public Property Slab_ReinFType() As Integer
        Get
            Return m_reinForcement
        End Get
        Set(ByVal Value As Integer)
            m_reinForcement = Value
        End Set
    End Property
    Public Property Mesh_type() As String
        Get
            Return m_Mesh_type
        End Get
        Set(ByVal Value As String)
            ' The comparison uses the trimmed value, so a display string that trims down to the
            ' stored name does not mark the project changed or notify.
            Dim trimmed As String
            ' A value with "/" at index 3 keeps its first three characters, so "ABC/xyz" stores
            ' "ABC"; otherwise a "(" beyond index 3 cuts the string one character before it, so
            ' "ABCD (x)" stores "ABCD" without the space.
            If Value IsNot Nothing AndAlso Value.IndexOf("/") = 3 Then
                trimmed = Value.Substring(0, 3)
            ElseIf Value IsNot Nothing AndAlso Value.IndexOf("(") > 3 Then
                trimmed = Value.Substring(0, Value.IndexOf("(") - 1)
            Else
                trimmed = Value
            End If
            If m_Mesh_type <> trimmed Then
                m_Mesh_type = trimmed
                ProjectManager.ProjectChanged = True
                NotifyProperty("Mesh_type")
            End If

        End Set
    End Property
    Public Property Mesh_cover() As Double
        Get
            Return m_Mesh_cover
        End Get
        Set(ByVal Value As Double)
            If m_Mesh_cover <> Value Then
                ProjectManager.ProjectChanged = True
                m_Mesh_cover = Value
                NotifyProperty("Mesh_cover")
            End If
        End Set
    End Property
    Public Property Mesh_layer() As Integer
        Get
            Return m_Mesh_layer
        End Get
        Set(ByVal Value As Integer)
            ' The layer is always assigned and notified, even for an equal value; only the changed
            ' flag depends on a difference.
            If m_Mesh_layer <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Mesh_layer = Value
            NotifyProperty("Mesh_layer")
        End Set
    End Property

    Public Property Mesh_py() As Double
        Get
            Return m_Mesh_py
        End Get
        Set(ByVal Value As Double)
            If m_Mesh_py <> Value Then
                ProjectManager.ProjectChanged = True
                m_Mesh_py = Value
                NotifyProperty("Mesh_py")
            End If
        End Set
    End Property

    Public Property Fiber_novomesh() As Integer
        Get
            Return m_Fiber_novomesh
        End Get
        Set(ByVal Value As Integer)
            ' Fiber dosage is stored without any notification.
            If m_Fiber_novomesh <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Fiber_novomesh = Value
        End Set
    End Property

End Class
''' <summary>
''' Bar settings: a diameter default chosen by design code, a yield stress from the code, and an
''' axis distance taken from the defaults or from the deck in the current project.
''' </summary>
Public Class BarData
    Inherits ObjectPropertyChanged

    Private m_Bar_dia As String
    Private m_Bar_py As Double
    Private m_Bar_yr As Double

    Public Sub New()
        Dim bardia As String = ""
        ' Eurocode projects take the EC diameter default, and every other code takes the BS one.
        If ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
            bardia = ProjectManager.Defaults.GeneralDefault.BarDefaults.DefaultECDiameter
        Else
            bardia = ProjectManager.Defaults.GeneralDefault.BarDefaults.DefaultBSDiameter
        End If
        m_Bar_dia = bardia
        m_Bar_yr = Double.Parse(ProjectManager.Defaults.GeneralDefault.BarDefaults.AxisDistance)

        ' ResetLocaleData is not called here, so a new instance keeps the AxisDistance default
        ' until a locale reset replaces it with 70 or 30.
        ResetCodeData()
    End Sub
    Public Sub ResetCodeData()
        ' Yield stress is re-read from the current design code on each code reset; the diameter,
        ' although chosen by code at construction, is not.
        m_Bar_py = Double.Parse(ProjectManager.CurrentDesignCode.BarDefaults.BarYieldStree)
    End Sub
    Public Sub ResetLocaleData()
        ' Two named deck profiles get an axis distance of 70; any other deck, or no loaded
        ' project, gets 30. AndAlso stops before ComdeckStructure is touched when Project is
        ' Nothing.
        If ProjectManager.Project IsNot Nothing AndAlso (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" OrElse ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225") Then
            m_Bar_yr = 70.0
        Else
            m_Bar_yr = 30.0
        End If

    End Sub
    Public Property Bar_dia() As String
        Get
            Return m_Bar_dia
        End Get
        Set(ByVal Value As String)
            ' The bar diameter is stored as text and raises no notification.
            If m_Bar_dia <> Value Then
                ProjectManager.ProjectChanged = True
            End If
            m_Bar_dia = Value
        End Set
    End Property

    Public Property Bar_py() As Double
        Get
            Return m_Bar_py
        End Get
        Set(ByVal Value As Double)
            If m_Bar_py <> Value Then
                ProjectManager.ProjectChanged = True
                m_Bar_py = Value
                NotifyProperty("Bar_py")
            End If

        End Set
    End Property

    Public Property Bar_yr() As Double
        Get
            Return m_Bar_yr
        End Get
        Set(ByVal Value As Double)
            If m_Bar_yr <> Value Then
                ProjectManager.ProjectChanged = True
                m_Bar_yr = Value
                NotifyProperty("Bar_yr")
            End If
        End Set
    End Property
End Class
