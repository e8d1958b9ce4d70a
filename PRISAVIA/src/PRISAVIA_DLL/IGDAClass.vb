Namespace PRISAVIA_DLL
    ' The engine's interface: every input, result and method that PRISAVIA exposes.
    Public Interface IGDAClass
        ''' <summary>
        ''' Read-write, so a caller can clear or set Error_Code, Error_Message and Error_Source as
        ''' well as read them; the interface declares no rule linking them to the Boolean results of
        ''' the methods below.
        ''' </summary>
        Property Error_Code As Integer
        Property Error_Message As String
        Property Error_Source As String
        ''' <summary>
        ''' Indexed read-only results here, through Position and the Fire_ arrays below, take an
        ''' Integer index; the interface fixes no lower bound or count, so the valid range is left
        ''' to the implementing class.
        ''' </summary>
        ReadOnly Property tMplRd(ByVal Index As Integer) As Single
        ReadOnly Property tV(ByVal Index As Integer) As Single
        ReadOnly Property tM(ByVal Index As Integer) As Single
        ReadOnly Property DefT(ByVal Index As Integer) As Single
        ReadOnly Property Position(ByVal Index As Integer) As Single
        ReadOnly Property Fire_xi(ByVal Index As Integer) As Single
        ReadOnly Property Fire_Mi(ByVal Index As Integer) As Single
        ReadOnly Property Fire_di(ByVal Index As Integer) As Single
        ''' <summary>
        ''' Fire_FibreSpan and the members from here to FibreBondUnityFactor are plain read-only
        ''' Single values, readable but not assignable through this interface.
        ''' </summary>
        ReadOnly Property Fire_FibreSpan() As Single
        ReadOnly Property Fire_Ri(ByVal Index As Integer) As Single
        ReadOnly Property FibreMaxSupMom() As Single
        ReadOnly Property Max_mom() As Single
        ReadOnly Property Fire_UF2() As Single
        ReadOnly Property FibreMaxSpanLoc() As Single
        ReadOnly Property FibreMaxSpanMom() As Single
        ReadOnly Property Min_mom() As Single
        ReadOnly Property Fire_UF1() As Single
        ReadOnly Property FibreForceinSteelDeck() As Single
        ReadOnly Property FibreAppliedShear() As Single
        ReadOnly Property FibreShearBondCapacity() As Single
        ReadOnly Property FibreBondUnityFactor() As Single
        ''' <summary>
        ''' Integer so it can hold a PRISAVIA_Constants.TYPEOFDECKS value, whose one member is
        ''' SINGLESPANDECK; enum to Integer converts implicitly, but nothing in the type rejects
        ''' other integers.
        ''' </summary>
        Property typeofdeck() As Integer
        ''' <summary>
        ''' Short, so values are limited to -32768 through 32767, and an Integer assigned under
        ''' Option Strict On needs an explicit conversion.
        ''' </summary>
        Property conType() As Short
        Property FBond_Lim() As Single
        Property pdlim() As Single
        ''' <summary>
        ''' Takes the PRISAVIA_Constants.spantype members SS or dS as an Integer; span, span1 and
        ''' span2 below are separate Single inputs with no declared tie to this value.
        ''' </summary>
        Property spanType() As Integer
        Property span() As Single
        Property span1() As Single
        Property span2() As Single
        Property propWidth() As Single
        Property supwidth() As Single
        Property NUMALL() As Single
        Property NUMALR() As Single
        ''' <summary>
        ''' curVersion is a settable Integer, distinct from getVersion, which returns a String.
        ''' </summary>
        Property curVersion() As Integer
        ''' <summary>
        ''' L, Va1, Va3 and noSpans are read-only; noSpans is a Single, so code using it as a loop
        ''' bound or array size must convert it, for example CInt(2.0!) giving 2.
        ''' </summary>
        ReadOnly Property L() As Single
        ReadOnly Property Va1() As Single
        ReadOnly Property Va3() As Single
        ReadOnly Property noSpans() As Single
        ''' <summary>
        ''' bar_ inputs are read-write except bar_Area_transv_reinf_concentr_load, which the
        ''' implementation supplies and callers can only read.
        ''' </summary>
        Property bar_a() As Single
        ReadOnly Property bar_Area_transv_reinf_concentr_load() As Single
        Property bar_apm() As Single
        Property bar_dia() As Single
        Property bar_py() As Single
        Property bar_yr() As Single
        ''' <summary>
        ''' punch_ members are read-write, with punch_failLoad a String and punch_loadType an
        ''' Integer among Single siblings; the four Punch_ members after them are read-only.
        ''' </summary>
        Property punch_ds() As Single
        Property punch_W_total() As Single
        Property punch_VS() As Single
        Property punch_shearA() As Single
        Property punch_failLoad() As String
        Property punch_loadType() As Integer
        Property punch_punchVMax() As Single
        Property punch_punchVdes() As Single
        ReadOnly Property Punch_nu_Rdmax() As Single
        ReadOnly Property Punch_nu_Rdc() As Single
        ReadOnly Property Punch_ShearA_conc() As Single
        ReadOnly Property Punch_ShearA_control() As Single
        ''' <summary>
        ''' Every VertShear_ member is read-only; VertShear_DutchModel is the one Boolean, and it is
        ''' separate from the read-write UseDutchVericalShearModel further down, with no link
        ''' declared between them.
        ''' </summary>
        ReadOnly Property VertShear_DutchModel() As Boolean
        ReadOnly Property VertShear_nu_min() As Single
        ReadOnly Property VertShear_bw() As Single
        ReadOnly Property VertShear_C_Rdc() As Single
        ReadOnly Property VertShear_k() As Single
        ReadOnly Property VertShear_rho_l() As Single
        ReadOnly Property VertShear_dp() As Single
        ReadOnly Property VertShear_V_Rdc() As Single
        ''' <summary>
        ''' Seven of the names above reappear here with a _mesh suffix, nu_min through V_Rdc, so
        ''' each of those read-only quantities exists in two parallel forms.
        ''' </summary>
        ReadOnly Property VertShear_nu_min_mesh() As Single
        ReadOnly Property VertShear_bw_mesh() As Single
        ReadOnly Property VertShear_C_Rdc_mesh() As Single
        ReadOnly Property VertShear_k_mesh() As Single
        ReadOnly Property VertShear_rho_l_mesh() As Single
        ReadOnly Property VertShear_dp_mesh() As Single
        ReadOnly Property VertShear_V_Rdc_mesh() As Single
        ''' <summary>
        ''' VertShear_V_Rdc_Vlu, VertShear_a and VertShear_VRd_p have no _mesh twin.
        ''' </summary>
        ReadOnly Property VertShear_V_Rdc_Vlu() As Single
        ReadOnly Property VertShear_a() As Single
        ReadOnly Property VertShear_VRd_p() As Single
        ''' <summary>
        ''' Every deck_ member from here to deck_xcrit is read-write, so an implementing class must
        ''' supply both accessors; deck_shutter and deck_simplySupported are Boolean and the rest
        ''' Single.
        ''' </summary>
        Property deck_ap() As Single
        Property deck_ape() As Single
        Property deck_br() As Single
        Property deck_class() As Single
        Property deck_clearSpan() As Single
        Property deck_db() As Single
        Property deck_dc() As Single
        Property deck_dd() As Single
        Property deck_ds_m() As Single
        Property deck_ds_V() As Single
        Property deck_Em() As Single
        Property deck_Fbar() As Single
        Property deck_Fcon() As Single
        Property deck_fdeck() As Single
        Property deck_h() As Single
        Property deck_Ix() As Single
        Property deck_Ix_dyn() As Single
        Property deck_Ix_Long() As Single
        Property deck_Ix_mean() As Single
        Property deck_Kr() As Single
        Property deck_Mr() As Single
        Property deck_EIhog_k() As Single
        Property deck_EIhog_m() As Single
        Property deck_leff() As Single
        Property deck_MrN() As Single
        Property deck_MrNResidual() As Single
        Property deck_MrP() As Single
        Property deck_Prop() As Single
        Property deck_Pw() As Single
        Property deck_PwEnd() As Single
        Property deck_volume() As Single
        Property deck_py() As Single
        Property deck_pyFireMax() As Single
        Property deck_pyR() As Single
        Property deck_rho() As Single
        Property deck_shutter() As Boolean
        Property deck_simplySupported() As Boolean
        Property deck_st() As Single
        Property deck_t() As Single
        Property deck_tauuRD() As Single
        Property deck_tn() As Single
        Property deck_wcr() As Single
        Property deck_wt() As Single
        Property deck_wtr() As Single
        Property deck_yp() As Single
        Property deck_PNA() As Single
        Property deck_z() As Single
        Property deck_bearingW() As Single
        Property deck_intRadius() As Single
        Property deck_MfRd() As Single
        Property deck_MplRd() As Single
        Property deck_FibreDataRefYield() As Single
        Property deck_MP_lowerlimit() As Single
        Property deck_Interaction_limit() As Single
        Property deck_RP_factor() As Single
        Property deck_xcrit() As Single
        ''' <summary>
        ''' slab_ members are read-write Singles except slab_class, a String, and slab_reinfType and
        ''' slab_continuity, which are Integers.
        ''' </summary>
        Property slab_alpha() As Single
        Property slab_class() As String
        Property slab_clearSpan() As Single
        Property slab_fck() As Single
        Property slab_fcu() As Single
        Property slab_h() As Single
        Property slab_hs() As Single
        Property slab_Ix_mean() As Single
        Property slab_Ixu() As Single
        Property slab_Ixc() As Single
        Property slab_Leff() As Single
        Property slab_reinfType() As Integer
        Property slab_rhoD() As Single
        Property slab_RhoS() As Single
        Property slab_rhoW() As Single
        Property slab_type() As Single
        Property slab_vcd() As Single
        ''' <summary>
        ''' Integer holding a PRISAVIA_Constants.beam_end_condition value, BEC_SS, BEC_End or
        ''' BEC_int; reading it back as that enum needs CType under Option Strict On.
        ''' </summary>
        Property slab_continuity() As Integer
        ''' <summary>
        ''' fire_ members are read-write; fire_euroMeth is an Integer and every other one here,
        ''' fire_Meth included, is a Single.
        ''' </summary>
        Property fire_euroMeth() As Integer
        Property fire_clearSpan() As Single
        Property fire_FIL1() As Single
        Property fire_FIL2() As Single
        Property fire_Leff() As Single
        Property fire_Ma() As Single
        Property fire_Meth() As Single
        Property fire_Mhog() As Single
        Property fire_MposMax() As Single
        Property fire_Mr() As Single
        Property fire_Msag() As Single
        Property fire_prd() As Single
        Property fire_prdmax() As Single
        Property fire_Pro() As Single
        Property fire_SLW() As Single
        Property fire_upLift() As Single
        ''' <summary>
        ''' Out_fibre and OutputBendingDeflectionTable are read-only Booleans that callers can test
        ''' but not set.
        ''' </summary>
        ReadOnly Property Out_fibre() As Boolean
        ReadOnly Property OutputBendingDeflectionTable() As Boolean
        Property fibre_dosage() As Integer
        ''' <summary>
        ''' mesh_ inputs are read-write except mesh_msgDisplay; mesh_type is a String among Singles.
        ''' </summary>
        Property mesh_A() As Single
        ReadOnly Property mesh_msgDisplay() As Boolean
        Property mesh_cover() As Single
        Property mesh_dia() As Single
        Property mesh_py() As Single
        Property mesh_type() As String
        ''' <summary>
        ''' Carries the PRISAVIA_Constants.MESHLAYER values, 1 for SINGLE_LAYER_MESH or 2 for
        ''' DOUBLE_LAYER_MESH; as a plain Integer it accepts any other value too.
        ''' </summary>
        Property mesh_layer() As Integer
        ''' <summary>
        ''' stud_no is a Short and stud_use a Boolean; the other stud_ members are Singles.
        ''' </summary>
        Property stud_dia() As Single
        Property stud_no() As Short
        Property stud_use() As Boolean
        Property stud_pa1() As Single
        Property stud_pa2() As Single
        Property stud_pa() As Single
        ''' <summary>
        ''' lLoad_ members here and lLoad_ild below are read-write Singles; Fire_ilo and Fire_ilp
        ''' sit among them and are read-write too, unlike the indexed Fire_ results near the top.
        ''' </summary>
        Property lLoad_ilo() As Single
        Property lLoad_ilp() As Single
        Property lLoad_scs() As Single
        Property lLoad_sfi() As Single
        Property lLoad_ilc() As Single
        Property lLoad_dlc() As Single
        Property lLoad_dlcp() As Single
        Property lLoad_dlcD() As Single
        Property lLoad_dlcW() As Single
        Property lLoad_dld() As Single
        Property lLoad_NFL() As Single
        Property lLoad_cdL() As Single
        Property lLoad_idL() As Single
        Property lLoad_tdL() As Single
        Property lLoad_cdLA() As Single
        Property lLoad_idLA() As Single
        Property lLoad_tdLA() As Single
        Property lLoad_ssd() As Single
        Property lLoad_reinft() As Single
        Property Fire_ilo() As Single
        Property Fire_ilp() As Single
        Property lLoad_cdLnP() As Single
        Property lLoad_cdLAnP() As Single
        Property lLoad_cdLnPcrit() As Single
        Property lLoad_cdLPcrit() As Single
        Property psf_dead() As Single
        Property psf_FIRE() As Single
        Property psf_live() As Single
        Property lLoad_ild() As Single
        Property psf_sdead() As Single
        ''' <summary>
        ''' Europsf_ and ANZsf_ factors are independent read-write Singles; the interface declares
        ''' no relation between the two groups.
        ''' </summary>
        Property Europsf_gamma_G() As Single
        Property Europsf_gamma_Q() As Single
        Property Europsf_gamma_M0() As Single
        Property Europsf_gamma_M1() As Single
        Property Europsf_gamma_C() As Single
        Property Europsf_gamma_S() As Single
        Property Europsf_gamma_VS() As Single
        Property Europsf_xi() As Single
        Property Europsf_psi0() As Single
        Property Europsf_psi1() As Single
        Property Europsf_psi2() As Single
        Property ANZsf_phi_v() As Single
        Property ANZsf_phi_cs() As Single
        Property ANZsf_phi_sr() As Single
        Property ANZsf_phi_ls() As Single
        ''' <summary>
        ''' ufs_ members through ufs_R_Case2 are all read-write Singles; ufs_sls_sigma_hog and
        ''' ufs_sls_sigma_sag, declared further down, share the prefix.
        ''' </summary>
        Property ufs_cs() As Single
        Property ufs_ns() As Single
        Property ufs_def() As Single
        Property ufs_Fire() As Single
        Property ufs_MAX() As Single
        Property ufs_aa() As Single
        Property ufs_ccEnd() As Single
        Property ufs_aaP() As Single
        Property ufs_aaN() As Single
        Property ufs_aaNResidual() As Single
        Property ufs_bb() As Single
        Property ufs_cc() As Single
        Property ufs_dd() As Single
        Property ufs_dd1() As Single
        Property ufs_dd2() As Single
        Property ufs_ee() As Single
        Property ufs_ee1() As Single
        Property ufs_ee2() As Single
        Property ufs_ff() As Single
        Property ufs_gg() As Single
        Property ufs_hh() As Single
        Property ufs_ii() As Single
        Property ufs_i2() As Single
        Property ufs_i21() As Single
        Property ufs_i22() As Single
        Property ufs_jj() As Single
        Property ufs_kk() As Single
        Property ufs_ll() As Single
        Property ufs_mm() As Single
        Property ufs_nn() As Single
        Property ufs_oo() As Single
        Property ufs_pp() As Single
        Property ufs_pl() As Single
        Property ufs_R_Case1() As Single
        Property ufs_R_Case2() As Single
        ''' <summary>
        ''' ns_ properties are read-write Singles; the indexed ns_xi through ns_defDi are Functions,
        ''' and ns_pv is declared near the end.
        ''' </summary>
        Property ns_udlT() As Single
        Property ns_MrP() As Single
        Property ns_Vr() As Single
        Property ns_VS() As Single
        Property ns_def() As Single
        Property ns_defA() As Single
        Property ns_defD() As Single
        Property ns_V_deck() As Single
        Property ns_V_bar() As Single
        Property ns_M_bar() As Single
        Property ns_V_stud() As Single
        Property ns_vc() As Single
        Property ns_v() As Single
        Property ns_VRc() As Single
        Property ns_VRp() As Single
        Property ns_tauRD() As Single
        Property ns_kv() As Single
        Property ns_eta() As Single
        Property ns_defP() As Single
        Property ns_defpr() As Single
        Property ns_Vpr() As Single
        Property ns_Man() As Single
        Property ns_Map() As Single
        Property ns_Va() As Single
        Property ns_Vas() As Single
        Property ns_Av() As Single
        Property ns_Lv() As Single
        Property ns_MposMax() As Single
        Property ns_DiposMax() As Single
        Property ns_DAposMax() As Single
        Property ns_DDposMax() As Single
        ''' <summary>
        ''' Read-only; VB names are case-insensitive, so this is reached as ns_P_pbRd as well, and
        ''' the same holds for CS_VaMW among the cs_ members.
        ''' </summary>
        ReadOnly Property NS_P_pbRd() As Single
        ''' <summary>
        ''' cs_ members are read-write; cs_pdist is a Short and cs_plastic_hinge_at_support a
        ''' Boolean, the rest Singles.
        ''' </summary>
        Property cs_udlT() As Single
        Property cs_MrN() As Single
        Property cs_MrP() As Single
        Property cs_Vr() As Single
        Property cs_Vrv() As Single
        Property cs_Vrb() As Single
        Property cs_VS() As Single
        Property cs_Pw() As Single
        Property cs_PwEnd() As Single
        Property cs_pdist() As Short
        Property cs_def() As Single
        Property cs_def1() As Single
        ''' <summary>
        ''' lLoad_dlcSuperPonding is read-only and sits among the cs_ members, apart from the other
        ''' lLoad_ inputs.
        ''' </summary>
        ReadOnly Property lLoad_dlcSuperPonding() As Single
        Property cs_defP() As Single
        Property cs_Vpr() As Single
        Property cs_pv() As Single
        Property cs_pb() As Single
        Property cs_Man() As Single
        Property cs_ManPlastic() As Single
        Property cs_MapPlastic() As Single
        Property cs_RaMaxEndReac() As Single
        Property cs_RaMaxEndReacplastic() As Single
        Property cs_plastic_hinge_at_support() As Boolean
        Property cs_MrN_Case1() As Single
        Property cs_MrN_Case2() As Single
        Property cs_Map() As Single
        Property cs_MaPn() As Single
        Property cs_Va() As Single
        Property cs_RLM() As Single
        Property cs_RLP() As Single
        Property cs_VaM() As Single
        Property cs_xmP() As Single
        Property cs_RcUP() As Single
        Property cs_ManW() As Single
        Property cs_VaW() As Single
        Property CS_VaMW() As Single
        Property cs_VaWMaxReac() As Single
        Property cs_ManWMaxReac() As Single
        Property cs_VaMWMaxReac() As Single
        Property cs_VaMMaxOverallShear() As Single
        Property cs_VAMWMaxIntermShear() As Single
        Property cs_ManWMaxIntermShear() As Single
        Property cs_ManSLS() As Single
        Property cs_VaSLSMaxHog() As Single
        Property cs_VaSLS() As Single
        Property cs_ManSLSMaxReact() As Single
        Property cs_sigma_sag_sls() As Single
        Property cs_sigma_hog_sls() As Single
        Property ufs_sls_sigma_hog() As Single
        Property ufs_sls_sigma_sag() As Single
        ''' <summary>
        ''' mesh_CalculatedMesh and bar_CalculatedBar are read-write Strings, so a caller can
        ''' overwrite them as well as read them.
        ''' </summary>
        Property mesh_limitCover() As Single
        Property mesh_CalculatedMesh() As String
        Property bar_CalculatedBar() As String
        ''' <summary>
        ''' Run_ModifyMRCurve, iem_flag and UseDutchVericalShearModel are read-write Booleans.
        ''' </summary>
        Property Run_ModifyMRCurve() As Boolean
        Property Vdove() As Single
        Property iem_flag() As Boolean
        Property UseDutchVericalShearModel() As Boolean
        Property Ixh() As Single
        Property WCC() As Single
        ''' <summary>
        ''' curProject_iCode and iLocale are Integers with no enum in PRISAVIA_Constants for them.
        ''' </summary>
        Property curProject_iCode() As Integer
        Property iLocale() As Integer
        ''' <summary>
        ''' out_ members are read-write except out_Fire_total_UDL; out_str is the one String in the
        ''' group.
        ''' </summary>
        Property out_Max_Stat() As Single
        Property out_Fire_Span1() As Single
        Property out_Fire_Span2() As Single
        Property out_Fire_Force() As Single
        Property out_Fire_FBond() As Single
        Property out_Fire_UF_bond() As Single
        Property out_Fire_Adj_mom() As Single
        ReadOnly Property out_Fire_total_UDL() As Single
        Property out_Slabdata_Frequency() As Single
        Property out_Bond_Stat() As Single
        Property out_sigma_sag_sls() As Single
        Property out_sigma_hog_sls() As Single
        Property out_str() As String
        ''' <summary>
        ''' ns_xi through ns_defDi are Functions taking an Integer index, so they cannot be
        ''' assigned; as with the indexed properties, the valid index range is left to the
        ''' implementation.
        ''' </summary>
        Function ns_xi(ByVal index As Integer) As Single
        Function ns_vi(ByVal index As Integer) As Single
        Function ns_defii(ByVal index As Integer) As Single
        Function ns_defAi(ByVal index As Integer) As Single
        Function ns_defDi(ByVal index As Integer) As Single
        ''' <summary>
        ''' Takes PRISAVIA_Constants.LONGSHEARMETHOD, M_K or PARTIAL_SHEAR_CONNECTION, as an
        ''' Integer; deck_BendingWebCrushingMethod below has no matching enum in PRISAVIA_Constants.
        ''' </summary>
        Property deck_LongShearMeth() As Integer
        Property deck_BendingWebCrushingMethod() As Integer
        ''' <summary>
        ''' Takes dead and live values with b0, tf and a start and end position, returning a
        ''' Boolean; a caller that omits WidthLimitSlabEdge passes 99000.0.
        ''' </summary>
        Function addParallelLoad(dead As Single, live As Single, b0 As Single, tf As Single, loadStart As Single, loadEnd As Single, Optional WidthLimitSlabEdge As Single = 99000.0) As Boolean
        ''' <summary>
        ''' Same dead, live, b0 and tf arguments as addParallelLoad, but a single position x and no
        ''' WidthLimitSlabEdge.
        ''' </summary>
        Function addPerpendicularLoad(dead As Single, live As Single, b0 As Single, tf As Single, x As Single) As Boolean
        ''' <summary>
        ''' Every argument is ByRef, so the implementation may assign new arrays to the caller's
        ''' variables, and a caller cannot rely on the lengths it passed in.
        ''' </summary>
        Function getPerpendicularLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef x() As Single) As Boolean
        ''' <summary>
        ''' All arguments are ByVal Strings, so nothing flows back through them and the String
        ''' return is the only output; the reinforcement arguments are Strings here but Single
        ''' arrays in the matching ByRef overload.
        ''' </summary>
        Function getPerpendicularLoadJson(ByVal load_value As String, ByVal load_type As String, ByVal b0 As String, ByVal tf As String, ByVal x As String, ByVal load_reinfFlagALR As String, ByVal load_reinfTypeALR As String) As String
        ''' <summary>
        ''' Parallel counterpart of getPerpendicularLoadJson, with load_start, load_end and
        ''' WidthLimitSlabEdge Strings in place of x.
        ''' </summary>
        Function getParallelLoadJson(ByVal load_value As String, ByVal load_type As String, ByVal b0 As String, ByVal tf As String, ByVal load_start As String, ByVal load_end As String, ByVal WidthLimitSlabEdge As String, ByVal load_reinfFlagALL As String, ByVal load_reinfTypeALL As String) As String
        ''' <summary>
        ''' Overload of the five-array getPerpendicularLoad adding load_reinfFlagALR and
        ''' load_reinfTypeALR, both declared as Single arrays.
        ''' </summary>
        Function getPerpendicularLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef x() As Single, ByRef load_reinfFlagALR() As Single, ByRef load_reinfTypeALR() As Single) As Boolean
        ''' <summary>
        ''' WidthLimitSlabEdge is an Optional ByRef List(Of Single) defaulting to Nothing, so a
        ''' six-argument call binds here and the implementation then sees Nothing in that parameter.
        ''' </summary>
        Function getParallelLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef load_start() As Single, ByRef load_end() As Single, Optional ByRef WidthLimitSlabEdge As List(Of Single) = Nothing) As Boolean
        ''' <summary>
        ''' Unlike the overload above, WidthLimitSlabEdge is required here, together with the two
        ''' reinforcement Single arrays.
        ''' </summary>
        Function getParallelLoad(ByRef load_value() As Single, ByRef load_type() As String, ByRef b0() As Single, ByRef tf() As Single, ByRef load_start() As Single, ByRef load_end() As Single, ByRef WidthLimitSlabEdge As List(Of Single), ByRef load_reinfFlagALL() As Single, ByRef load_reinfTypeALL() As Single) As Boolean
        ''' <summary>
        ''' Shares addParallelLoad's leading arguments and its 99000.0 default, but takes location
        ''' and length instead of a start and end.
        ''' </summary>
        Function addPointLoad(dead As Single, live As Single, b0 As Single, tf As Single, location As Single, length As Single, Optional WidthLimitSlabEdge As Single = 99000.0) As Boolean
        ''' <summary>
        ''' The ten Single values are told apart only by position, Item1 to Item10, so swapping two
        ''' arguments still compiles.
        ''' </summary>
        Function addFireData(Item1 As Single, Item2 As Single, Item3 As Single, Item4 As Single, Item5 As Single, Item6 As Single, Item7 As Single, Item8 As Single, Item9 As Single, Item10 As Single) As Boolean
        Function addFireFibreData(Phi As Single, MomRes As Single, Eav As Single, DeckForce As Single, DMom As Single) As Boolean
        ''' <summary>
        ''' Takes no arguments and returns a Boolean; the interface declares no events, so callers
        ''' learn the outcome through that value and the members they read.
        ''' </summary>
        Function analyse() As Boolean
        Function getVersion() As String
        Function printCS() As Boolean
        Function printNS() As Boolean
        ''' <summary>
        ''' ns_pv is a read-write Single like the earlier ns_ members, only declared apart from
        ''' them.
        ''' </summary>
        Property ns_pv() As Single
        ''' <summary>
        ''' NumberOfPoints is an Integer passed by value, and the Boolean is the method's one
        ''' return.
        ''' </summary>
        Function CalcGraphics(ByVal NumberOfPoints As Integer) As Boolean
    End Interface
End Namespace
