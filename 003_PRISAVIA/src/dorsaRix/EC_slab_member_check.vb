Namespace dorsaRix
Public Class EC_slab_member_check : Inherits Aslab_member_check_base

    Public Sub New()
        MyBase.New()


    End Sub

    'longitudinal shear resistance of a profiled sheet parallel to its ribs according EC4
    ' m,k = empirical parameters see clause 9.7.3 Eurocode 4
    'Ap  = section area of one longitudinal rib at the end of slab
    'Ls  = shear span of slab
    'dp  = distance from centroind of total tensile force
    'bs  = widrh of steel rib section or cross-section area of one longitudinal rib
    'V_Ed   from  EC_CL_6method_Vmk_method
    Sub LongitudinalShearResistance_mk_method(ByVal V_Ed As Double, ByVal slab_width As Double, _
                                              ByVal dist_centroind_extreme_fibre As Double, _
                                              ByVal gamma_VS As Double, ByVal sect_area_nominal As Double, _
                                              ByVal shear_span As Double, ByVal m_fact As Double, ByVal k_fact As Double, _
                                              ByRef V_lRd As Double, ByRef UF As Double, ByRef strix As String)

        Dim m As Double = m_fact
        Dim k As Double = k_fact
        Dim Ap As Double = sect_area_nominal
        Dim Ls As Double = shear_span
        Dim dp As Double = dist_centroind_extreme_fibre
        Dim bs As Double = slab_width


        ' Example: bs=1000, dp=100, gamma_VS=1.25, m=200, Ap=1500, Ls=600, k=0.1 gives 80000 *
        ' (300000/600000 + 0.1) = 80000 * 0.6 = 48000.
        V_lRd = bs * dp / gamma_VS * (m * Ap / (bs * Ls) + k)
        ' A UF above 1 means V_Ed exceeds the resistance. Double division does not throw, so a
        ' zero V_lRd yields Infinity or NaN.
        UF = V_Ed / V_lRd

        ' The report is appended to whatever strix already holds.
        strix += "***  Longitudinal shear resistance" & vbLf
        strix += "m factor              =" & m & vbLf
        strix += "k factor              =" & k & vbLf
        strix += "Ap                    =" & Ap & vbLf
        strix += "Ls                    =" & Ls & vbLf
        strix += "dp                    =" & dp & vbLf

        strix += "V_lRd                 = " & V_lRd & vbLf
        strix += "UF                    = " & UF & vbLf

    End Sub
End Class
End Namespace
