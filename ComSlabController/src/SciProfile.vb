Imports System.Xml.Serialization

''' <summary>
''' Section properties of one deck at one nominal thickness and grade, in the engine's units:
''' lengths mm, areas mm²/m, second moments mm⁴/m, moments kNm/m, stresses N/mm², forces kN/m.
''' Deck, Thickness and Grade name the entry as the defaults list them. BSProfile adds the BS5950
''' values, EcProfile those for Eurocode and AS/NZS 2327.
''' </summary>
Public Class SciProfile
    <XmlAttribute()> Public Deck As String
    <XmlAttribute()> Public Thickness As String
    <XmlAttribute()> Public Grade As String
    ' The reference printed in the reports.
    <XmlAttribute()> Public deck_name As String
    ' 0 deep, 1 shallow, 2 100 mm deck.
    <XmlAttribute()> Public typeofdeck As String
    <XmlAttribute()> Public deck_h As Single
    <XmlAttribute()> Public deck_st As Single
    <XmlAttribute()> Public deck_wcr As Single
    <XmlAttribute()> Public deck_wtr As Single
    <XmlAttribute()> Public deck_t As Single
    <XmlAttribute()> Public deck_tn As Single
    <XmlAttribute()> Public deck_py As Single
    ' Self weight, kN/m².
    <XmlAttribute()> Public deck_wt As Single
    <XmlAttribute()> Public deck_ap As Single
    <XmlAttribute()> Public deck_yp As Single
    <XmlAttribute()> Public deck_Ix As Single
    <XmlAttribute()> Public deck_Ixh As Single
    <XmlAttribute()> Public deck_MrP As Single
    <XmlAttribute()> Public deck_MrN As Single
    ' Shear bond m and k.
    <XmlAttribute()> Public deck_Mr As Single
    <XmlAttribute()> Public deck_Kr As Single
    ' Web crushing resistance (kN/m) and test web crushing value; 0 means calculated.
    <XmlAttribute()> Public deck_Pw As Single
    <XmlAttribute()> Public deck_WCC As Single
    ' Concrete area in one rib, mm².
    <XmlAttribute()> Public deck_volume As Single
    ' Largest share of hogging moment redistributed, %.
    <XmlAttribute()> Public pdlim As Single
    <XmlAttribute()> Public Vdove As Single
    <XmlAttribute()> Public EIhog_k As Single
    <XmlAttribute()> Public EIhog_m As Single
    ' "on" or "off".
    <XmlAttribute()> Public iem_flag As String
End Class

Public Class BSProfile
    Inherits SciProfile
    ' Longest fire period (min) for a slab reinforced by fibre alone.
    <XmlAttribute()> Public fire_prdmax As Single
    <XmlAttribute()> Public Run_ModifyMRCurve As Boolean
    ' Deck yield (N/mm²) the fibre fire data were worked out for.
    <XmlAttribute()> Public deck_FibreDataRefYield As String
End Class

Public Class EcProfile
    Inherits SciProfile
    <XmlAttribute()> Public deck_Ape As Single
    <XmlAttribute()> Public deck_TauuRd As Single
    <XmlAttribute()> Public deck_MfRd As Single
    <XmlAttribute()> Public deck_MplRd As Single
    ' Plastic neutral axis of the deck above its underside, mm.
    <XmlAttribute()> Public deck_PNA As Single
    <XmlAttribute()> Public deck_intRadius As Single
End Class
