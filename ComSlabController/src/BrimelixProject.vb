''' <summary>
''' Holds one project's inputs and results for XML serialization: software and job properties, plus
''' the structure, loading and design sections. It subscribes to each section's update event and
''' passes the changed property name to the matching ValidationManager check. Stage results are kept
''' outside the XML. Reading MaxUF also sets the pass/fail bitmap and the Status. The reset methods
''' clear code-specific or locale-specific data in the structure and design sections, then raise
''' CodeUpdated.
''' </summary>
<Xml.Serialization.XmlRoot("BrimelixProject")>
Public Class BrimelixProject
    Dim m_Job_Props As JopProperties
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new object through the property unhooks the
    ''' old one and hooks Validate to the new one.
    ''' </summary>
    Private WithEvents m_struct As LorvaraStructure
    Private WithEvents m_load As LorvaraLoading
    Private WithEvents m_design As LorvaraDesign
    Private m_status As ProjectManager.SectionStatus
    Private m_Stages As SciStages
    Private m_MaxUF As Double
    Private m_Pass As Bitmap
    ''' <summary>
    ''' The list is created on first access, so this getter never returns Nothing; it is ignored by
    ''' XML serialization, so it is empty again after loading.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property Stages As SciStages
        Get
            If m_Stages Is Nothing Then m_Stages = New SciStages()
            Return m_Stages
        End Get
        Set(value As SciStages)
            m_Stages = value
        End Set
    End Property
    ''' <summary>
    ''' The getter only ever raises the stored value and never lowers it. For example, with a stored
    ''' 0.8 and stages at 0.9 and 1.2, it returns 1.2 and marks the project failed. A value of
    ''' exactly 1.0 passes. With no stages, the stored value is judged as it is.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property MaxUF As Double
        Get
            For Each item In Stages.stageList
                If m_MaxUF < item.MaxUF Then
                    m_MaxUF = item.MaxUF
                End If
            Next
            If (m_MaxUF > 1.0) Then
                m_Pass = My.Resources.Resource.failed
                m_status = ProjectManager.SectionStatus.Fail
            Else
                m_Pass = My.Resources.Resource.passed
                m_status = ProjectManager.SectionStatus.Pass
            End If

            Return m_MaxUF
        End Get
        Set(value As Double)
            m_MaxUF = value
        End Set
    End Property
    ''' <summary>
    ''' This is set as a side effect of reading MaxUF, so it stays Nothing until MaxUF has been read
    ''' or a value is assigned.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Public Property Pass As Bitmap
        Get
            Return m_Pass
        End Get
        Set(value As Bitmap)
            m_Pass = value
        End Set
    End Property
    Public Property Software_Props As SoftwareVersionProperties
    Public Property Job_Props As JopProperties
        Get
            Return m_Job_Props
        End Get
        Set(value As JopProperties)
            m_Job_Props = value
        End Set
    End Property
    Public Property ComdeckStructure As LorvaraStructure
        Get
            Return m_struct
        End Get
        Set(value As LorvaraStructure)
            m_struct = value
        End Set
    End Property
    Public Property Loading As LorvaraLoading
        Get
            Return m_load
        End Get
        Set(value As LorvaraLoading)
            m_load = value
        End Set
    End Property
    Public Property Design As LorvaraDesign
        Get
            Return m_design
        End Get
        Set(value As LorvaraDesign)
            m_design = value

        End Set
    End Property
    Public Property Status As ProjectManager.SectionStatus
        Get
            Return m_status
        End Get
        Set(value As ProjectManager.SectionStatus)
            m_status = value
        End Set
    End Property
    ''' <summary>
    ''' The sections are created here so that their events are hooked from the start. Status stays
    ''' Unsatisfactory until MaxUF is read.
    ''' </summary>
    Public Sub New()
        Software_Props = New SoftwareVersionProperties()
        m_Job_Props = New JopProperties()
        m_struct = New LorvaraStructure()
        m_load = New LorvaraLoading()
        m_design = New LorvaraDesign()
        m_status = ProjectManager.SectionStatus.Unsatisfactory

    End Sub
    ''' <summary>
    ''' The names are compared exactly, so a name that is renamed in a section must also be changed
    ''' here. A name that matches neither a list nor a prefix is not validated.
    ''' </summary>
    Private Sub Validate(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles m_struct.propertyUpdated, m_load.PropertyUpdated, m_design.propertyUpdated
        'find if it is from structure secion
        Select Case e.PropertyName
            Case "Deck_Name", "Span1", "Span2", "Span_type", "SupWidth", "PropWidth", "Deck_Prop", "Slab_h", "Slab_alpha", "Slab_Type", "Slab_rhoW", "Slab_rhoD", "Stud_dia", "Bar_yr", "Bar_py", "Mesh_py", "Mesh_cover", "Mesh_layer", "Mesh_area", "Mesh_type"
                ValidationManager.ValidateStructure(e.PropertyName)
            Case "ILoad_Ilo", "ILoad_Sfi", "ILoad_Ilp", "ILoad_Scs", "Slab_hs", "Slab_RhoS", "NomberOfParallel", "NumberOfPerpendicular", "NumberOfPoint"
                ValidationManager.ValidateLoading(e.PropertyName)
            Case "ILoad_CdlAnp", "ILoad_Cdlnp", "Fire_Pro", "Fire_Prd", "ILoad_Cdl", "ILoad_CdlA", "Iload_Idl", "ILoad_IdlA", "ILoad_Tdl", "ILoad_TdlA", "ILoad_NFL", "Psf_Dead", "Psf_SDead", "Psf_Live", "Psf_Fire"
                ValidationManager.ValidateDesign(e.PropertyName)
            Case Else
                ' This catches indexed names built from a prefix; the prefix test is
                ' case-sensitive.
                If e.PropertyName.StartsWith("Parallel") OrElse e.PropertyName.StartsWith("perpendicular") OrElse e.PropertyName.StartsWith("Point") Then
                    ValidationManager.ValidateLoading(e.PropertyName)
                End If
        End Select
        ' This is reset after every update event, whichever branch ran.
        MessageManager.IsSecondTime = False

    End Sub
    Public Event CodeUpdated As EventHandler
    ''' <summary>
    ''' The locale reset also raises CodeUpdated, so listeners get two notifications from this call.
    ''' </summary>
    Public Sub ResetCodeSpecificInputs()
        Me.ComdeckStructure.ResetCodeData()
        Me.Design.ResetCodeData()
        ResetLocaleSpecificInputs()
        RaiseEvent CodeUpdated(Me, Nothing)
    End Sub
    Public Sub ResetLocaleSpecificInputs()
        Me.ComdeckStructure.ResetLocaleData()
        Me.Design.ResetLocaleData()
        RaiseEvent CodeUpdated(Me, Nothing)
    End Sub

End Class
