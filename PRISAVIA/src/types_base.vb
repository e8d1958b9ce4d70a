''' <summary>
''' Base of the slab member checks: the PIM (partial interaction method) point kinds and results.
''' </summary>
Public Class Aslab_member_check_base

    Public Enum pim_pttype
        ptStart
        ptEnd
    End Enum

    ''' <summary>
    ''' One entry per node of the PIM mesh in every list, supports included, in node order.
    ''' </summary>
    Public Class pim_results_type
        Public ID As New ArrayList
        Public element_length As New ArrayList
        Public element_centroid_from_origin As New ArrayList
        Public element_load_moment As New ArrayList           ' load over the bending effective width
        Public element_load_shear As New ArrayList            ' load over the shear effective width
        Public bem_for_moment_and_longShear As New ArrayList
        Public bev_for_vertical_shear As New ArrayList
        Public M_plRd As New ArrayList
        Public xpl As New ArrayList                           ' depth of plastic stress block
        Public z As New ArrayList                             ' lever arm
        Public Ncf As New ArrayList                           ' compressive force
        Public M_des As New ArrayList
        Public V_des As New ArrayList
        Public deflection As New ArrayList
        Public UF_pim As New ArrayList
        Public results_shear_diagram_area As Double
        Public UF_max As Double
        Public UF_max_indx As Integer
    End Class
End Class

''' <summary>
''' Intermediate results of the composite stage slab checks, kept for the reports.
''' </summary>
Public Class Types_base

    Public Structure rslt_int
        Dim EC_NS_slab_Longitudinal_shear As Longitudinal_shear
        Dim EC_NS_slab_Punch_shear As Punch_shear
        Dim EC_NS_slab_Shear_resist_Cross_section As Shear_resist_Cross_section
    End Structure

    Public Structure Longitudinal_shear
        Dim P_pbRd As Double
    End Structure

    Public Structure Punch_shear
        Dim nu_Rdmax As Double
        Dim nu_Rdc As Double
        Dim ShearA_conc As Double
        Dim ShearA_control As Double
    End Structure

    Public Structure Shear_resist_Cross_section
        Dim UseDutchVericalShearModel As Boolean
        Dim bw As Double
        Dim C_Rdc As Double
        Dim dp_mm As Double
        Dim k As Double
        Dim nu_min As Double
        Dim rho_l As Double
        Dim V_Rdc As Double
        Dim bw_mesh As Double
        Dim C_Rdc_mesh As Double
        Dim dp_mm_mesh As Double
        Dim k_mesh As Double
        Dim nu_min_mesh As Double
        Dim rho_l_mesh As Double
        Dim V_Rdc_mesh As Double
        Dim Vlu As Double
        Dim a As Double
        Dim VRd_p As Double
    End Structure
End Class
