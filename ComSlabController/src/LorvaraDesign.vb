' Holds the slab design settings as four nested objects: fire design, deflection limits, partial
' load factors and psi combination factors. Each is filled from ProjectManager defaults and the
' current design code when it is constructed. The outer Reset methods push code or locale defaults
' back into three of them. The guarded setters in the deflection and partial load classes flag the
' project as changed and notify. SomePropertyChanged relays notifications from three of the nested
' objects outward as propertyUpdated.
Imports ComSlabRes.DesignRules.SlabCode

Public Class LorvaraDesign
    Public Event propertyUpdated As System.ComponentModel.PropertyChangedEventHandler
    ''' <summary>
    ''' Each nested constructor reads ProjectManager defaults and the current design code at once,
    ''' so those must be loaded before a LorvaraDesign is created. Assigning to the WithEvents
    ''' fields wires three of the objects to SomePropertyChanged.
    ''' </summary>
    Sub New()
        m_defliction = New Defliction
        m_fireDesign = New FireDesign
        m_partialLoad = New PartialLoadFactor
        m_psiFac = New PSIFactor
    End Sub

    ''' <summary>
    ''' Deflection limits have no reset method and keep their values. The nested resets write
    ''' straight to fields, so no ProjectChanged flag or notification results.
    ''' </summary>
    Public Sub ResetCodeData()
        FireDes.ResetCodeData()
        PartialLoads.ResetCodeData()
        PSI.ResetCodeData()
    End Sub
    ''' <summary>
    ''' FireDesign.ResetLocaleData is empty, so only the partial load and psi factors can change
    ''' here, and only for the Eurocode or AS/NZS 2327 names.
    ''' </summary>
    Public Sub ResetLocaleData()
        FireDes.ResetLocaleData()
        PartialLoads.ResetLocaleData()
        PSI.ResetLocaleData()
    End Sub
    Property DeflictionLimit() As Defliction
        Get
            Return m_defliction
        End Get
        Set(ByVal value As Defliction)
            m_defliction = value
        End Set
    End Property
    ''' <summary>
    ''' Replacing the FireDesign through this setter rebinds the WithEvents field, so the new
    ''' object's notifications are relayed and the old object's stop.
    ''' </summary>
    Property FireDes() As FireDesign
        Get
            Return m_fireDesign
        End Get
        Set(ByVal value As FireDesign)
            m_fireDesign = value
        End Set
    End Property
    Property PartialLoads() As PartialLoadFactor
        Get
            Return m_partialLoad
        End Get
        Set(ByVal value As PartialLoadFactor)
            m_partialLoad = value
        End Set
    End Property
    ''' <summary>
    ''' m_psiFac is absent from the Handles list of SomePropertyChanged and PSIFactor declares no
    ''' events, so PSI changes are never relayed.
    ''' </summary>
    Property PSI() As PSIFactor
        Get
            Return m_psiFac
        End Get
        Set(ByVal value As PSIFactor)
            m_psiFac = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the fire design method index, fire resistance period, longitudinal shear method and
    ''' proportion of live load. They are seeded from the current design code's default
    ''' reinforcement type and from the general defaults.
    ''' </summary>
    Public Class FireDesign
        Inherits ObjectPropertyChanged

        Private m_designMethod As Integer
        Private m_fireResistance As Double
        Private m_proportionLiveLoad As Double
        Private m_sharedMethod As Integer

        Sub New()
            ResetCodeData()
        End Sub

        Public Sub ResetCodeData()
            ' The fire method is looked up on the default reinforcement type, and the resistance
            ' period then comes from that method, so m_designMethod must be assigned before the
            ' period is read. Double.Parse throws on a non-numeric default string and nothing here
            ' catches it, so a bad default aborts the constructor.
            Dim LReinf As Reinforcement = ProjectManager.CurrentDesignCode.GetReinforcementType(ProjectManager.CurrentDesignCode.ReinforcementDefaults.DefaultReinforcementType)
            m_designMethod = LReinf.FireDesignDefaults.DefaultFireDesignMethod
            m_fireResistance = Double.Parse(LReinf.GetFireDesignMethod(m_designMethod).DefaultFireResistancePeriod)
            m_sharedMethod = ProjectManager.CurrentDesignCode.ShearMethodDefaults.DefaultLongitudinalShearMethod
            m_proportionLiveLoad = Double.Parse(ProjectManager.Defaults.GeneralDefault.FireDesignDefault.ProportionOfLiveload)
        End Sub

        ''' <summary>
        ''' Does nothing, though the outer ResetLocaleData still calls it.
        ''' </summary>
        Public Sub ResetLocaleData()

        End Sub

        ''' <summary>
        ''' Neither this setter nor Fire_Meth flags the project as changed or raises a notification,
        ''' so edits to the two method indices are not relayed.
        ''' </summary>
        Property LongShear_Meth() As Integer
            Get
                Return m_sharedMethod
            End Get
            Set(ByVal value As Integer)
                m_sharedMethod = value
            End Set
        End Property
        ''' <summary>
        ''' Changing the method does not re-read its default resistance period; Fire_Prd keeps its
        ''' old value until ResetCodeData runs.
        ''' </summary>
        Property Fire_Meth() As Integer
            Get
                Return m_designMethod
            End Get
            Set(ByVal value As Integer)
                m_designMethod = value
            End Set
        End Property
        Property Fire_Prd() As Double
            Get
                Return m_fireResistance
            End Get
            Set(ByVal value As Double)
                m_fireResistance = value
                ' Notifies on every assignment, even of an unchanged value, and unlike Fire_Pro
                ' leaves ProjectChanged untouched.
                NotifyProperty("Fire_Prd")
            End Set
        End Property
        Public Property Fire_Pro() As Double
            Get
                Return m_proportionLiveLoad
            End Get
            Set(ByVal value As Double)
                ' Exact Double comparison: assigning the stored value returns early, with no flag
                ' and no notification. Every Defliction and PartialLoadFactor setter uses the same
                ' guard.
                If m_proportionLiveLoad = value Then Exit Property
                ProjectChanged = True
                m_proportionLiveLoad = value
                NotifyProperty("Fire_Pro")
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Holds eight deflection limits, a span value and an absolute value for each of four cases:
    ''' construction load, construction load not propped, imposed load and total load. They are read
    ''' only in the constructor, since the class has no reset method.
    ''' </summary>
    Public Class Defliction
        Inherits ObjectPropertyChanged
        Private m_constructionDeflictionSpan1 As Double 'Construction load
        Private m_constructionDeflictionAbsolute1 As Double
        Private m_constructionDeflictionSpan2 As Double 'Construction load not propped
        Private m_constructionDeflictionAbsolute2 As Double
        Private m_imposedDeflictionSpan As Double
        Private m_imposedDeflictionAbsolute As Double
        Private m_totalDefilitionAbsolute As Double
        Private m_totalDeflictionSpan As Double
        Sub New()
            ' Each default is a string parsed with Double.Parse, which uses the current culture
            ' and throws on malformed text, so a failure on any line aborts construction.
            m_constructionDeflictionAbsolute1 = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ConstructionStage_Absolute)
            m_constructionDeflictionAbsolute2 = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ConstructionStageNp_Absolute)
            m_constructionDeflictionSpan1 = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ConstructionStage_Span)
            m_constructionDeflictionSpan2 = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ConstructionStageNp_Span)
            m_imposedDeflictionAbsolute = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ImposedLoad_Absolute)
            m_imposedDeflictionSpan = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.ImposedLoad_Span)
            m_totalDefilitionAbsolute = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.TotalLoad_Absolute)
            m_totalDeflictionSpan = Double.Parse(ProjectManager.Defaults.GeneralDefault.DeflectionLimitDefaults.TotalLoad_Span)
        End Sub
        ''' <summary>
        ''' Each setter from here to ILoad_TdlA skips an equal value, sets ProjectChanged, stores
        ''' the value, then notifies with the property's own name, which the outer class relays as
        ''' propertyUpdated.
        ''' </summary>
        Property ILoad_Cdl() As Double
            Get
                Return m_constructionDeflictionSpan1
            End Get
            Set(ByVal value As Double)
                If m_constructionDeflictionSpan1 = value Then Exit Property
                ProjectChanged = True
                m_constructionDeflictionSpan1 = value
                NotifyProperty("ILoad_Cdl")
            End Set
        End Property
        Property ILoad_CdlA() As Double
            Get
                Return m_constructionDeflictionAbsolute1
            End Get
            Set(ByVal value As Double)
                If m_constructionDeflictionAbsolute1 = value Then Exit Property
                ProjectChanged = True
                m_constructionDeflictionAbsolute1 = value
                NotifyProperty("ILoad_CdlA")
            End Set
        End Property
        Property ILoad_Cdlnp() As Double
            Get
                Return m_constructionDeflictionSpan2
            End Get
            Set(ByVal value As Double)
                If m_constructionDeflictionSpan2 = value Then Exit Property
                ProjectChanged = True
                m_constructionDeflictionSpan2 = value
                NotifyProperty("ILoad_Cdlnp")
            End Set
        End Property
        Property ILoad_CdlAnp() As Double
            Get
                Return m_constructionDeflictionAbsolute2
            End Get
            Set(ByVal value As Double)
                If m_constructionDeflictionAbsolute2 = value Then Exit Property
                ProjectChanged = True
                m_constructionDeflictionAbsolute2 = value
                NotifyProperty("ILoad_CdlAnp")
            End Set
        End Property
        Property Iload_Idl() As Double
            Get
                Return m_imposedDeflictionSpan
            End Get
            Set(ByVal value As Double)
                If m_imposedDeflictionSpan = value Then Exit Property
                ProjectChanged = True
                m_imposedDeflictionSpan = value
                NotifyProperty("Iload_Idl")
            End Set
        End Property
        Property ILoad_IdlA() As Double
            Get
                Return m_imposedDeflictionAbsolute
            End Get
            Set(ByVal value As Double)
                If m_imposedDeflictionAbsolute = value Then Exit Property
                ProjectChanged = True
                m_imposedDeflictionAbsolute = value
                NotifyProperty("ILoad_IdlA")
            End Set
        End Property
        Property ILoad_Tdl() As Double
            Get
                Return m_totalDeflictionSpan
            End Get
            Set(ByVal value As Double)
                If m_totalDeflictionSpan = value Then Exit Property
                ProjectChanged = True
                m_totalDeflictionSpan = value
                NotifyProperty("ILoad_Tdl")
            End Set
        End Property
        Property ILoad_TdlA() As Double
            Get
                Return m_totalDefilitionAbsolute
            End Get
            Set(ByVal value As Double)
                If m_totalDefilitionAbsolute = value Then Exit Property
                ProjectChanged = True
                m_totalDefilitionAbsolute = value
                NotifyProperty("ILoad_TdlA")
            End Set
        End Property

    End Class
    ''' <summary>
    ''' Holds the dead, imposed, superimposed dead and fire load factors plus a natural frequency
    ''' limit. The dead and imposed factors are Doubles, while the superimposed and fire factors
    ''' keep the raw default strings.
    ''' </summary>
    Public Class PartialLoadFactor
        Inherits ObjectPropertyChanged
        Private m_deadLoad As Double
        Private m_imposedLoad As Double
        Private m_superDeadload As String
        Private m_fire As String
        Private m_frequencyLimit As Double

        Sub New()
            ' BS5950 takes its factors from ResetCodeData and every other code name from
            ' ResetLocaleData. CurrentDesignCode is dereferenced here without a null check, so it
            ' must be set before construction.
            If CurrentDesignCode.Name = "BS5950" Then
                ResetCodeData()
            Else
                ResetLocaleData()
            End If
            ' Neither reset method touches the frequency limit, so it is set only here or through
            ' ILoad_NFL.
            m_frequencyLimit = CDbl(ProjectManager.Defaults.GeneralDefault.VariationsDefaults.NaturalFrequencyLimit)
        End Sub
        Public Sub ResetCodeData()
            ' Exceptions, such as a default that CDbl cannot convert, are shown in a message box
            ' and swallowed. Fields assigned before the failure keep their new values and the rest
            ' keep their old ones.
            Try
                If CurrentDesignCode IsNot Nothing Then
                    If CurrentDesignCode.Name = "BS5950" Then
                        m_deadLoad = CDbl(ProjectManager.DefaultCodeData_BS5950.Dead_load_gammaf)
                        m_imposedLoad = CDbl(ProjectManager.DefaultCodeData_BS5950.Live_load_gammaf)
                        ' The superimposed dead factor copies the same Dead_load_gammaf string as
                        ' the dead factor, so under BS5950 both start equal: a default of "1.35"
                        ' gives 1.35 and "1.35".
                        m_superDeadload = ProjectManager.DefaultCodeData_BS5950.Dead_load_gammaf
                        m_fire = ProjectManager.DefaultCodeData_BS5950.Fire_load_gammaf
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Only the Eurocode and AS/NZS 2327 names change anything; any other code leaves all four
        ''' factors as they were, which for a new object means 0 and Nothing. A null
        ''' CurrentDesignCode throws inside the Try and is shown as a message.
        ''' </summary>
        Public Sub ResetLocaleData()
            Try
                If CurrentDesignCode.Name = "Eurocode" Then
                    m_deadLoad = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_G
                    m_imposedLoad = ProjectManager.DefaultEurocodeCodeData.PSF.Europsf_gamma_Q
                    m_superDeadload = CurrentDesignCode.PartialLoadFactorsDefaults.SuperimposedLoad
                    m_fire = CurrentDesignCode.PartialLoadFactorsDefaults.FireLoad
                End If
                ' The AS/NZS data reuses the Europsf_gamma property names. For both codes the
                ' superimposed and fire factors come from the design code's own
                ' PartialLoadFactorsDefaults.
                If CurrentDesignCode.Name = "AS/NZS 2327" Then
                    m_deadLoad = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_G
                    m_imposedLoad = ProjectManager.DefaultASNZSCodeData.PSF.Europsf_gamma_Q
                    m_superDeadload = CurrentDesignCode.PartialLoadFactorsDefaults.SuperimposedLoad
                    m_fire = CurrentDesignCode.PartialLoadFactorsDefaults.FireLoad
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End Sub
        Public Property ILoad_NFL As Double
            Get
                Return Me.m_frequencyLimit
            End Get
            Set(ByVal value As Double)
                If m_frequencyLimit = value Then Exit Property
                ProjectChanged = True
                m_frequencyLimit = value
                NotifyProperty("ILoad_NFL")
            End Set
        End Property
        Public Property Psf_Dead() As Double
            Get
                Return m_deadLoad
            End Get
            Set(ByVal value As Double)
                If m_deadLoad = value Then Exit Property
                ProjectChanged = True
                m_deadLoad = value
                NotifyProperty("Psf_Dead")
            End Set
        End Property
        Public Property Psf_SDead() As String
            Get
                Return m_superDeadload
            End Get
            Set(ByVal value As String)
                If m_superDeadload = value Then Exit Property
                ProjectChanged = True
                m_superDeadload = value
                NotifyProperty("Psf_SDead")
            End Set
        End Property
        Property Psf_Live() As Double
            Get
                Return m_imposedLoad
            End Get
            Set(ByVal value As Double)
                If m_imposedLoad = value Then Exit Property
                ProjectChanged = True
                m_imposedLoad = value
                NotifyProperty("Psf_Live")
            End Set
        End Property
        Property Psf_Fire() As String
            Get
                Return m_fire
            End Get
            Set(ByVal value As String)
                If m_fire = value Then Exit Property
                ProjectChanged = True
                m_fire = value
                NotifyProperty("Psf_Fire")
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Holds one imposed-load category number and the three psi factors copied from that category.
    ''' It does not inherit ObjectPropertyChanged, so its setters neither flag the project as
    ''' changed nor notify.
    ''' </summary>
    Public Class PSIFactor
        Private m_imposedCategory As Integer
        Private m_l1 As Double
        Private m_l2 As Double
        Private m_l3 As Double

        Sub New()
            ResetLocaleData()

        End Sub
        ''' <summary>
        ''' Does nothing, though the outer ResetCodeData still calls it.
        ''' </summary>
        Public Sub ResetCodeData()

        End Sub
        Public Sub ResetLocaleData()
            ' CurrentDesignCode is read without a null check, so a missing code throws here,
            ' including from the constructor. Missing default data for the matching code just
            ' leaves the fields unchanged.
            If CurrentDesignCode.Name = "Eurocode" Then
                If ProjectManager.DefaultEurocodeCodeData IsNot Nothing Then
                    ' The category index is stored first and then used to fetch the PSICategory
                    ' whose three values are copied, so the fields always describe one category.
                    m_imposedCategory = ProjectManager.DefaultEurocodeCodeData.PSI.DefaultCategory
                    Dim LCategory As PSICategory = ProjectManager.DefaultEurocodeCodeData.PSI.GetCategory(m_imposedCategory)
                    m_l1 = LCategory.Europsf_psi0
                    m_l2 = LCategory.Europsf_psi1
                    m_l3 = LCategory.Europsf_psi2
                End If
            End If
            If CurrentDesignCode.Name = "AS/NZS 2327" Then
                If ProjectManager.DefaultASNZSCodeData IsNot Nothing Then
                    m_imposedCategory = ProjectManager.DefaultASNZSCodeData.PSI.DefaultCategory
                    Dim LCategory As PSICategory = ProjectManager.DefaultASNZSCodeData.PSI.GetCategory(m_imposedCategory)
                    m_l1 = LCategory.Europsf_psi0
                    m_l2 = LCategory.Europsf_psi1
                    m_l3 = LCategory.Europsf_psi2
                End If
            End If
        End Sub

        Public Property Imposed_Category() As Integer
            Get
                Return m_imposedCategory
            End Get
            Set(ByVal value As Integer)
                ' Assigning a category does not reload the psi values; they stay as last copied
                ' until ResetLocaleData runs again, which also restores the default category.
                m_imposedCategory = value
            End Set
        End Property
        Public Property Europsf_psi0() As Double
            Get
                Return m_l1
            End Get
            Set(ByVal value As Double)
                m_l1 = value
            End Set
        End Property
        Public Property Europsf_psi1() As Double
            Get
                Return m_l2
            End Get
            Set(ByVal value As Double)
                m_l2 = value
            End Set
        End Property
        Public Property Europsf_psi2() As Double
            Get
                Return m_l3
            End Get
            Set(ByVal value As Double)
                m_l3 = value
            End Set
        End Property

    End Class

    Private WithEvents m_fireDesign As FireDesign
    Private WithEvents m_defliction As Defliction
    Private WithEvents m_partialLoad As PartialLoadFactor
    Private WithEvents m_psiFac As PSIFactor

    ''' <summary>
    ''' The nested object's sender and event args pass straight through, so listeners see
    ''' FireDesign, Defliction or PartialLoadFactor as the sender rather than LorvaraDesign.
    ''' </summary>
    Private Sub SomePropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_fireDesign.PropertyChanged, m_defliction.PropertyChanged, m_partialLoad.PropertyChanged
        RaiseEvent propertyUpdated(sender, e)
    End Sub

End Class
