Imports System.Math

Namespace mibeFen
''' <summary>
''' Computes a slab's longitudinal shear resistance by the m-k method, compares a design shear
''' against it, and reports both. The single method works only on its arguments and keeps no state
''' between calls. It returns the resistance and utilisation through ByRef parameters and appends a
''' labelled summary to the caller's text.
''' </summary>
Public Class ANZS_slab_member_check
    Inherits Aslab_member_check_base
    ''' <summary>
    ''' V_lRd and UF are overwritten, but strix is extended, so repeated calls accumulate successive
    ''' sections in the same text.
    ''' </summary>
    Public Sub LongitudinalShearResistance_mk_method(ByVal V_Ed As Double, _
                                                       ByVal slab_width As Double, _
                                                       ByVal dist_centroind_extreme_fibre As Double, _
                                                       ByVal phi_ls As Double, _
                                                       ByVal sect_area_nominal As Double, _
                                                       ByVal shear_span As Double, _
                                                       ByVal m_fact As Double, _
                                                       ByVal k_fact As Double, _
                                                       ByRef V_lRd As Double, _
                                                       ByRef UF As Double, _
                                                       ByRef strix As String)

        'ANZS Eq 4.5.1

        Dim m As Double = m_fact
        Dim k As Double = k_fact

        ' These short aliases match the symbols used in the equation below.
        Dim Ap As Double = sect_area_nominal
        Dim Ls As Double = shear_span
        Dim dp As Double = dist_centroind_extreme_fibre
        Dim B As Double = slab_width


        ' Example: phi 0.8, B 1000, dp 100, m 150, Ap 1500, Ls 500, k 0.1 gives
        ' 0.8*100000*(0.45+0.1) = 44000. A zero B or Ls yields Infinity or NaN, not an exception.
        V_lRd = phi_ls * (B * dp) * (m * Ap / (B * Ls) + k)


        ' A value above 1 means the design shear exceeds the resistance.
        UF = V_Ed / V_lRd

        'build string
        strix = strix & "***  Longitudinal shear resistance" & vbLf
        ' Each number is turned to text by VB's default numeric conversion, which follows the
        ' current culture's decimal separator.
        strix = strix & "m factor              =" & m & vbLf
        strix = strix & "k factor              =" & k & vbLf
        strix = strix & "Ap                    =" & Ap & vbLf
        strix = strix & "Ls                    =" & Ls & vbLf
        strix = strix & "dp                    =" & dp & vbLf
        strix = strix & "V_lRd                 = " & V_lRd & vbLf
        strix = strix & "UF                    = " & UF & vbLf

    End Sub


End Class
End Namespace
