Namespace PRISAVIA_DLL
Partial Public Class PRISAVIA
    ' Backing fields of the input and output properties; SetGlobalsFromProps copies them to modGLB.
    Private ltypeofdeck, lspanType, lcurVersion, lslab_reinfType, lmesh_layer, lcurProject_icode As Integer
    Private lLocale, ldeck_longShearMeth, ldeck_BendingWebCrushingMethod, lfibre_dosage As Integer
    Private lconType, lstud_no As Short
    Private lFbond_Lim, lpdlim, lspan, lspan1, lspan2, lpropWidth As Single
    Private lsupwidth, lbar_a, lbar_apm, lbar_dia, lbar_py, lbar_yr As Single
    Private ldeck_ap, ldeck_ape, ldeck_Em, ldeck_h, ldeck_Ix, ldeck_Kr As Single
    Private ldeck_Mr, ldeck_EIhog_k, ldeck_EIhog_m, ldeck_MrN, ldeck_MrNResidual, ldeck_MrP As Single
    Private ldeck_Prop, ldeck_Pw, ldeck_PwEnd, ldeck_volume, ldeck_py, ldeck_pyFireMax As Single
    Private ldeck_pyR, ldeck_st, ldeck_t, ldeck_tauuRD, ldeck_tn, ldeck_wcr As Single
    Private ldeck_wt, ldeck_wtr, ldeck_yp, ldeck_PNA, ldeck_bearingW, ldeck_intRadius As Single
    Private ldeck_MfRd, ldeck_MplRd, ldeck_FibreDataRefYield, ldeck_MP_lowerlimit, ldeck_Interaction_limit, ldeck_RP_factor As Single
    Private ldeck_xcrit, lslab_alpha, lslab_fck, lslab_fcu, lslab_h, lslab_hs As Single
    Private lslab_rhoD, lslab_RhoS, lslab_rhoW, lslab_type, lfire_Meth, lfire_prd As Single
    Private lfire_prdmax, lfire_Pro, lmesh_A, lmesh_cover, lmesh_py, lstud_dia As Single
    Private llLoad_ilo, llLoad_ilp, llLoad_scs, llLoad_sfi, llLoad_ilc As Single
    Private llLoad_NFL, llLoad_cdL, llLoad_idL As Single
    Private llLoad_tdL, llLoad_cdLA, llLoad_idLA, llLoad_tdLA As Single
    Private llLoad_cdLnP, llLoad_cdLAnP, lpsf_dead, lpsf_FIRE, lpsf_live As Single
    Private llLoad_ild, lpsf_sdead, lEuropsf_gamma_G, lEuropsf_gamma_Q, lEuropsf_gamma_M0, lEuropsf_gamma_M1 As Single
    Private lEuropsf_gamma_C, lEuropsf_gamma_S, lEuropsf_gamma_VS, lEuropsf_xi, lEuropsf_psi0, lEuropsf_psi1 As Single
    Private lEuropsf_psi2, lANZsf_phi_v, lANZsf_phi_cs, lANZsf_phi_sr, lANZsf_phi_ls, lCS_VS As Single
    Private lVdove, ldeck_Ixh, ldeck_WCC, lout_Max_Stat, lout_Fire_Span1, lout_Fire_Span2 As Single
    Private lout_Fire_Force, lout_Fire_FBond, lout_Fire_UF_bond, lout_Fire_Adj_mom, lout_Slabdata_Frequency, lout_Bond_Stat As Single
    Private lout_sigma_sag_sls, lout_sigma_hog_sls As Single
    Private ldeck_shutter, ldeck_simplySupported, lstud_use, lRun_ModifyMRCurve, liem_flag As Boolean
    Private lslab_class, lmesh_type As String
    Private m_useDutchVericalShearModel As Boolean
    Private lFireDataArray() As Single
    Private lFireDataArrayCounter As Integer
    ' Stage flags: which of analyse, printCS, printNS and CalcGraphics have run on the current inputs.
    Private AnalyseCalledFlag, PrintCSCalledFlag, PrintNSCalledFlag, CalcGraphicsCalledFlag As Boolean
    Private GlobalVariablesWereSetFromInputPropertiesFlag As Boolean
    Private NumberOfGraphicsPoints As Integer
    ' Next free row of the parallel (ALL), perpendicular (ALR) and point load tables.
    Private index_all, index_alr, index_point As Integer
    ' Graphics results filled by CalcGraphics.
    Private tMa(), tVa(), DefTa(), Positiona(), tMPlRda() As Double

    ' Read by the reports.
    ReadOnly Property VertShear_Vlu() As Single
        Get
            Return CSng(rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.Vlu)
        End Get
    End Property
    ReadOnly Property numOfSpan() As Integer
        Get
            Return modGLB.SpanType
        End Get
    End Property

    ''' <summary>
    ''' Allocates the load tables, empties the fire data and sets the inputs that a caller may
    ''' leave unset: no product version, BS5950, UK locale, the minimum mesh and bar.
    ''' </summary>
    Private Sub reset()
        lLoad.Initialize()
        ClearFireData()
        ClearFireFibreData()
        lcurVersion = curVersion_index.cvNONE
        lcurProject_icode = design_code.BS5950
        lLocale = en_locale.L01_UK
        lmesh_type = ""
        lbar_dia = 1
    End Sub
End Class
End Namespace
