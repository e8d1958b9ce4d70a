Imports System.Xml.Serialization

''' <summary>
''' The partial factors, combination factors and imposed-load categories of the design codes, read
''' from the CodeData file of the resource library.
''' </summary>
<XmlRoot("CodeData")>
Public Class DesignCodeData
    Public BS5950 As BS5950CodeData
    Public Eurocode As LimitStateCodeData
    Public ASNZS As LimitStateCodeData
End Class

Public Class BS5950CodeData
    <XmlAttribute()> Public Dead_load_gammaf As String
    <XmlAttribute()> Public Live_load_gammaf As String
    <XmlAttribute()> Public Fire_load_gammaf As String
End Class

Public Class LimitStateCodeData
    Public PSF As PartialSafetyFactors
    Public PSI As PSIData
    ' The reduction factor on permanent actions in the least favourable combination.
    Public Xi As Double
End Class

Public Class PartialSafetyFactors
    <XmlAttribute()> Public Europsf_gamma_G As Double
    <XmlAttribute()> Public Europsf_gamma_Q As Double
    <XmlAttribute()> Public Europsf_gamma_M0 As Double
    <XmlAttribute()> Public Europsf_gamma_M1 As Double
    <XmlAttribute()> Public Europsf_gamma_C As Double
    <XmlAttribute()> Public Europsf_gamma_S As Double
    <XmlAttribute()> Public Europsf_gamma_VS As Double
    <XmlAttribute()> Public ANZsf_phi_cs As Double
    <XmlAttribute()> Public ANZsf_phi_v As Double
    <XmlAttribute()> Public ANZsf_phi_sr As Double
    <XmlAttribute()> Public ANZsf_phi_ls As Double
End Class

Public Class PSIData
    <XmlAttribute()> Public DefaultCategory As Integer
    <XmlArrayItem("Category")> Public CategoryList As List(Of PSICategory)

    ''' <summary>
    ''' Nothing when no category has that value.
    ''' </summary>
    Public Function GetCategory(ByVal value As Integer) As PSICategory
        Return CategoryList.FirstOrDefault(Function(c) c.Value = value)
    End Function
End Class

Public Class PSICategory
    <XmlAttribute()> Public Property DisplayValue As String
    <XmlAttribute()> Public Property Value As Integer
    <XmlAttribute()> Public Property Europsf_psi0 As Double
    <XmlAttribute()> Public Property Europsf_psi1 As Double
    <XmlAttribute()> Public Property Europsf_psi2 As Double
End Class
