Namespace dorsaRix
Partial Public Class EC_slab_member_check : Inherits Aslab_member_check_base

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

    Partial Public Class EC_slab_PIM
        Public Enum en_load_type
            full_UDL
            line_load
        End Enum

        ''' <summary>
        ''' One load segment; load values are per unit length of one metre strip (kN/m2 -> kN/m).
        ''' </summary>
        Public Structure pim_point_indx
            Dim pt() As pim_seg_nodes
            Dim load_value As Double
            Dim loading_width As Double           ' only used for line loads
            Dim perpendicular As Boolean          ' True: both effective widths are 1.0
            Dim WidthLimitSlabEdge As Double      ' only used for line loads
            Dim mlt As Double                     ' scaler multiplier to the load value
            Dim load_type As en_load_type
        End Structure

        Partial Public Structure pim_seg_nodes
            Dim coord As Double
            Dim load_value As Double
            Dim type As pim_pttype
        End Structure

        Private m_load_segment() As pim_point_indx
        Private m_hf, m_hc, m_hp, m_slab_span, m_Ap, m_fypd, m_Abar, m_fybar, m_tau_uRd, m_fcd, m_ep, m_e As Double
        Private m_Ape, m_Mpa, m_BS1, m_BS2, m_num_stud_per_meter, m_dia_stud, m_dist_toEnd_stud, m_sheet_thickness, m_youngMod, m_Imajor As Double
        Private m_num_stud As Integer
    End Class
End Class
End Namespace
