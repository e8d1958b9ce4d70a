Partial Public Module modGLB
    ' Product versions accepted by PRISAVIA.curVersion; several names stand for one value.
    Public Enum curVersion_index
        ''' <summary>
        ''' DALREBEX, BS_5950 and EN_BS5950_85 all equal 0, so a comparison by any of them matches
        ''' the same stored value. Enum.GetName and ToString give only one name for a shared value,
        ''' and which one is not specified, so code should compare values rather than names.
        ''' </summary>
        DALREBEX = 0
        BS_5950 = 0
        EN_BS5950_85 = 0
        BriveZa = 1
        EN_BS5950_2000 = 1
        Ver2000 = 1
        Obtaro = 2
        v_2 = 2
        DALREBEX_DeepDeckOnly = 3
        v4donly = 3
        WELTATRO = 4
        PellenexUnitsBS_V2_COMPOSITE_INDEX_TKN_BY_ROOT = 4
        ElmeTro = 5
        SD6 = 5
        v501_21 = 5
        ''' <summary>
        ''' cvNONE and cvUpdate sit at 99, well away from the run 0 to 5, so they never collide with
        ''' a product value added after 5.
        ''' </summary>
        cvNONE = 99
        cvUpdate = 99
    End Enum
    Public Enum typeofdeck_index
        Deep_Deck = 0
        Shallow_Deck = 1
        CF100 = 2
    End Enum
    Public Enum deckType
        ''' <summary>
        ''' temporary takes Deep_Deck's value, 0, so a deckType converted to Integer equals
        ''' typeofdeck_index.Deep_Deck and the Integer typeofdeck field's default.
        ''' </summary>
        temporary = typeofdeck_index.Deep_Deck
    End Enum
    Public Enum spanType_index
        ''' <summary>
        ''' Numbering starts at 1, so the Integer SpanType field's default of 0 matches no member
        ''' until it is assigned.
        ''' </summary>
        stSINGLE = 1
        stDOUBLEorCONTINUOUS = 2
        stMULTIPLE = 3
    End Enum
    ' The engine's design codes (PRISAVIA.curProject_iCode); the app's names stand for the same values.
    Public Enum design_code
        ''' <summary>
        ''' Undefined is 0, so a design_code variable that is never set, or an Integer icode left at
        ''' its default, reads as Undefined.
        ''' </summary>
        Undefined = 0
        BS5950 = 1
        dcSCI = 1
        code_actions = 1
        EC3_EC4 = 2
        dcEUR = 2
        c_Eurocodes_new = 2
        ANZS = 3
        dcNewZealand = 3
        da_NZS3404 = 3
    End Enum
    Public Enum en_locale
        ''' <summary>
        ''' L06_other is 0, so an unset iLocale reads as L06_other. Value 6 has no member, so
        ''' CType(6, en_locale) gives an unnamed value.
        ''' </summary>
        L06_other = 0
        L01_UK = 1
        L02_NewZealand = 2
        L03_rest_of_the_world = 3
        L04_Ireland = 4
        L05_Netherlands = 5
        L07_Australia = 7
    End Enum
    Public Enum en_slabType
        stNormal = 0
        stLightWeigth = 1
    End Enum
    ' slab_type, as the reports name it.
    Public Enum CONCRETE_TYPE
        ''' <summary>
        ''' Each member takes its en_slabType value: CT_NWC = 0 and CT_SLWC = 1. Converting between
        ''' the two enums through Integer keeps the meaning.
        ''' </summary>
        CT_NWC = en_slabType.stNormal
        CT_SLWC = en_slabType.stLightWeigth
    End Enum
    Public Enum en_FireEuroMeth
        UK_NCCI_Method = 0
        Eurocode_Standard_Method = 1
        Eurocode_Fibre_Method = 2
    End Enum
    Public Enum en_SlabContinuity
        ''' <summary>
        ''' scSingle is 0, so an unset continuity value reads as scSingle.
        ''' </summary>
        scSingle = 0
        scEnd = 1
        scInternal = 2
    End Enum
    Public Enum reinforcement_type
        rtFibre = 0
        rtMesh = 1
        ''' <summary>
        ''' RT_MESH is an alias of rtMesh, so both are 1 and either can test a reinfType value.
        ''' </summary>
        RT_MESH = rtMesh
    End Enum
    Public Enum eError
        ''' <summary>
        ''' This negative Integer constant is the only member, so an eError variable at its default
        ''' of 0 has no name.
        ''' </summary>
        mesharea_undefined = -2147219500
    End Enum
    Public Enum en_longShearMeth
        mk = 0
        PartialInteraction = 1
    End Enum
    ' The fire checks ask for the fire combination as EC_lc3 (Eurocode) and ECB_Fire (AS/NZS).
    Public Enum en_load_combination
        EC_lc1
        EC_lc2
        fire
        ''' <summary>
        ''' EC_lc3 and ECB_Fire copy fire's value, 2. The members are numbered EC_lc1 = 0 and EC_lc2
        ''' = 1 implicitly.
        ''' </summary>
        EC_lc3 = fire
        ECB_Fire = fire
        ''' <summary>
        ''' After an explicit value the count resumes from it plus one. ECB_Fire = 2, so
        ''' sls_deflection_dynamic = 3 and the two members after it are 4 and 5.
        ''' </summary>
        sls_deflection_dynamic
        sls_deflection_imposed_occupancy_partitions
        sls_deflection_imposed_additional_services_screeds_finishes
    End Enum

    Public Structure DeckDetails
        ''' <summary>
        ''' DeckDetails is a value type, so assigning Deck to another variable copies every field.
        ''' Changes to the copy do not reach Deck. Singles start at 0.
        ''' </summary>
        Dim Ap As Single
        Dim Ape As Single
        Dim bearingW As Single
        ''' <summary>
        ''' Integer, not an enum type, so any Integer can be stored with no range check.
        ''' </summary>
        Dim BendingWebCrushingMethod As Integer
        Dim bR As Single
        Dim class_Renamed As Single
        Dim clearSpan As Single
        Dim db As Single
        Dim dc As Single
        Dim dd As Single
        Dim deck_volume As Single
        Dim ds_M As Single
        Dim ds_V As Single
        Dim EIhog_k As Single
        Dim EIhog_m As Single
        Dim Em As Single
        Dim Fbar As Single
        Dim Fcon As Single
        Dim Fdeck As Single
        Dim FibreDataRefYield As Single
        Dim h As Single
        Dim Interaction_limit As Single
        Dim intRadius As Single
        Dim Ix As Single
        Dim Ix_dyn As Single
        Dim Ix_Long As Single
        Dim Ix_mean As Single
        Dim Ixh As Single
        Dim Ixh_h_case1 As Single
        Dim Ixh_s_case2 As Single
        Dim Ixh_sls_case3 As Single
        Dim Kr As Single
        Dim Leff As Single
        Dim LongShearMeth As Integer
        Dim MfRd As Single
        Dim MP_lowerlimit As Single
        Dim MplRd As Single
        Dim Mr As Single
        Dim MrN As Single
        Dim MrNResidual As Single
        Dim MrP As Single
        ''' <summary>
        ''' Name starts as Nothing, not an empty string, until it is assigned.
        ''' </summary>
        Dim Name As String
        Dim PNA As Single
        Dim Prop As Single
        Dim Pw As Single
        Dim PwEnd As Single
        Dim py As Single
        Dim pyFireMax As Single
        Dim pyR As Single
        Dim rho As Single
        Dim RP_factor As Single
        Dim st As Single
        Dim t As Single
        Dim tau As Single
        Dim tn As Single
        Dim Vr As Single
        Dim WCC As Single
        Dim wcr As Single
        Dim wt As Single
        Dim wtr As Single
        Dim xcrit As Single
        Dim yp As Single
        Dim z As Single
    End Structure

    Public Structure SlabDetails
        Dim AcGross As Single
        Dim alpha As Single
        ''' <summary>
        ''' Here class_Renamed is a String, while DeckDetails.class_Renamed is a Single, so the two
        ''' cannot be assigned to each other without conversion.
        ''' </summary>
        Dim class_Renamed As String
        Dim clearSpan As Single
        Dim continuity As Integer
        Dim Ecm As Single
        Dim fck As Single
        Dim fcu As Single
        Dim Frequency As Single
        Dim h As Single
        Dim hs As Single
        Dim Ix_mean As Single
        Dim Ixc As Single
        Dim Ixu As Single
        Dim Leff As Single
        Dim reinfType As Integer
        Dim rhoD As Single
        Dim RhoS As Single
        Dim rhoW As Single
        ''' <summary>
        ''' type is a Single, so comparing it with an enum converts the enum value to Single.
        ''' </summary>
        Dim type As Single
        Dim Vcd As Single
    End Structure

    Public Structure UnityFactors
        ''' <summary>
        ''' All fields are Single and start at 0 until assigned.
        ''' </summary>
        Dim aa As Single
        Dim aaN As Single
        Dim aaNResidual As Single
        Dim aaP As Single
        Dim bb As Single
        Dim cc As Single
        Dim ccEnd As Single
        Dim cs As Single
        Dim dd As Single
        Dim dd1 As Single
        Dim dd2 As Single
        Dim def As Single
        Dim ee As Single
        Dim ee1 As Single
        Dim ee2 As Single
        Dim ff As Single
        Dim Fire As Single
        Dim gg As Single
        Dim gg1 As Single
        Dim gg2 As Single
        Dim hh As Single
        Dim i2 As Single
        Dim i21 As Single
        Dim i22 As Single
        Dim ii As Single
        Dim jj As Single
        Dim kk As Single
        Dim ll As Single
        Dim MAX As Single
        Dim mm As Single
        Dim nn As Single
        Dim ns As Single
        Dim oo As Single
        Dim pl As Single
        Dim pp As Single
        Dim R_Case1 As Single
        Dim R_Case2 As Single
        Dim sls_sigma_hog As Single
        Dim sls_sigma_sag As Single
    End Structure

    Public Structure BarDetails
        Dim A As Single
        Dim Apm As Single
        Dim Area_transv_reinf_concentr_load As Single
        ''' <summary>
        ''' CalculatedBar starts as Nothing.
        ''' </summary>
        Dim CalculatedBar As String
        Dim dia As Single
        Dim py As Single
        Dim wt As Single
        Dim yr As Single
    End Structure

    Public Structure MeshDetails
        Dim A As Single
        Dim CalculatedMesh As String
        Dim cover As Single
        Dim dia As Single
        Dim layer As Integer
        Dim limitCover As Single
        ''' <summary>
        ''' msgDisplay starts as False.
        ''' </summary>
        Dim msgDisplay As Boolean
        Dim py As Single
        Dim type As String
        Dim wt As Single
    End Structure

    Public Structure StudDetails
        Dim dia As Single
        ''' <summary>
        ''' No is a Short, so it holds at most 32767.
        ''' </summary>
        Dim No As Short
        Dim pa As Single
        Dim pa1 As Single
        Dim pa2 As Single
        Dim Use As Boolean
    End Structure

    Public Structure PunchDetails
        Dim ds As Single
        Dim failLoad As String
        Dim loadType As Integer
        Dim nu_Rdc As Single
        Dim nu_Rdmax As Single
        Dim punchVdes As Single
        Dim punchVMax As Single
        Dim shearA As Single
        Dim ShearA_conc As Single
        Dim ShearA_control As Single
        Dim VS As Single
        Dim W_total As Single
    End Structure

    Public Structure Europsf_factors
        ''' <summary>
        ''' These factors start at 0, so they must be filled before anything divides by gamc, gamm0
        ''' or the others.
        ''' </summary>
        Dim gamc As Single
        Dim gamg As Single
        Dim gamm0 As Single
        Dim gamm1 As Single
        Dim gamma_VS As Single
        Dim gamq As Single
        Dim gams As Single
        Dim psi0 As Single
        Dim psi1 As Single
        Dim psi2 As Single
        Dim xi As Single
    End Structure

    Public Structure ANZsf_factors
        Dim phi_cs As Single
        Dim phi_ls As Single
        Dim phi_sr As Single
        Dim phi_v As Single
    End Structure

    Public Structure UKpsf_factors
        Dim dead As Single
        Dim Fire As Single
        Dim live As Single
        Dim sdead As Single
    End Structure

    Public Structure AnalysisOptions
        ''' <summary>
        ''' Every option starts as False until set.
        ''' </summary>
        Dim IEMflag As Boolean
        Dim isPondingApplied As Boolean
        Dim PermanentFormwork As Boolean
        Dim SimplySupportedCS As Boolean
        Dim UseDutchVericalShearModel As Boolean
    End Structure

    Public Structure FibreOptions
        Dim Flag As Boolean
        Dim Flag_modifyMRCurve As Boolean
    End Structure

    Public Structure fibre_details
        Dim fibreMesh As Single
        Dim iNovoMesh As Integer
        Dim novoMesh As Integer
    End Structure

    Partial Structure ForcesAndResistances
        ''' <summary>
        ''' A partial structure: all its parts form one type, and every part's fields are copied
        ''' whenever CS or NS is assigned.
        ''' </summary>
        Dim def As Single
        Dim def1 As Single
        Dim def_Case1exclPond As Single
        Dim def_Case1inclPond As Single
        Dim def_Case2exclPond As Single
        Dim def_Case2inclPond As Single
        Dim def_Case3exclPond As Single
        Dim def_Case3inclPond As Single
        Dim defP As Single
        Dim defSuperPonding As Single
        Dim Man As Single
        Dim ManPlastic As Single
        Dim ManSLS As Single
        Dim ManSLSMaxReact As Single
        Dim ManW As Single
        Dim ManWMaxIntermShear As Single
        Dim ManWMaxReac As Single
        Dim Map As Single
        Dim MaPn As Single
        Dim MapPlastic As Single
        Dim MrN As Single
        Dim MrN_Case1 As Single
        Dim MrN_Case2 As Single
        Dim MrP As Single
        Dim pb As Single
        Dim pdist As Short
        Dim plastic_hinge_at_support As Boolean
        Dim pv_Renamed As Single
        Dim Pw As Single
        Dim PwEnd As Single
        Dim RaMaxEndReac As Single
        Dim RaMaxEndReacPlastic As Single
        Dim RcUP As Single
        Dim RLM As Single
        Dim RLP As Single
        Dim sigma_hog_sls As Single
        Dim sigma_sag_sls As Single
        Dim udlT As Single
        Dim Va As Single
        Dim VaM As Single
        Dim VaMMaxOverallShear As Single
        Dim VaMW As Single
        Dim VAMWMaxIntermShear As Single
        Dim VaMWMaxReac As Single
        Dim VaSLS As Single
        Dim VaSLSMaxHog As Single
        Dim VaW As Single
        Dim VaWMaxReac As Single
        Dim Vpr As Single
        Dim Vr As Single
        Dim Vrb As Single
        Dim Vrv As Single
        Dim VS As Single
        Dim xmP As Single
        Dim Av As Single
        Dim Av1_EC As Single
        Dim Av2_EC As Single
        Dim DAposMax As Single
        Dim DDposMax As Single
        Dim defA As Single
        Dim defD As Single
        Dim defpr As Single
        ''' <summary>
        ''' An array field holds only a reference, so a copied structure shares this array with the
        ''' original. It is Nothing until ReDim sizes it.
        ''' </summary>
        Dim defPropRem() As Single
        Dim DiposMax As Single
        Dim eta As Single
        Dim kv As Single
        Dim Lv As Single
        Dim Lv1_EC As Single
        Dim Lv2_EC As Single
        Dim M_bar As Single
        Dim Map1_EC As Single
        Dim Map2_EC As Single
        Dim MposMax As Single
        Dim tauRD As Single
        Dim udlT_ec1 As Single
        Dim udlT_ec2 As Single
        Dim v As Single
        Dim V_bar As Single
        Dim V_deck As Single
        Dim V_stud As Single
        Dim Va1_EC As Single
        Dim Va2_EC As Single
        Dim Vas As Single
        Dim Vas1_EC As Single
        Dim Vas2_EC As Single
        Dim vc As Single
        Dim VRc As Single
        Dim VRp As Single
    End Structure

    Partial Structure FireData
        Dim clearSpan As Single
        Dim Cur_conc As String
        Dim Cur_deck As String
        ''' <summary>
        ''' Cur_dgrade and Cur_Fdos are Double, while most fields are Single, so assigning them to
        ''' Single fields rounds them.
        ''' </summary>
        Dim Cur_dgrade As Double
        Dim Cur_Fdos As Double
        Dim Cur_FR As Integer
        Dim Cur_Sthk As Integer
        Dim Cur_td As Single
        Dim FibreSpan As Single
        Dim FIL1 As Single
        Dim FIL2 As Single
        Dim FireEuroMeth As Integer
        Dim ilo As Single
        Dim ilp As Single
        Dim Leff As Single
        Dim Ma As Single
        Dim Meth As Single
        Dim Mhog As Single
        Dim MposMax As Single
        Dim Mr As Single
        Dim Msag As Single
        Dim prd As Single
        Dim prdMax As Single
        Dim Pro As Single
        Dim SLW As Single
        Dim Span1 As Single
        Dim Span2 As Single
        Dim total_UDL As Single
        Dim UF1 As Single
        Dim UF2 As Single
        Dim UF_bond As Single
        Dim UFbar As Single
        Dim UFfib As Single
        Dim upLift As Single
    End Structure

    Partial Structure loadings
        Dim cdL As Single
        Dim cdLA As Single
        Dim cdLAnP As Single
        Dim cdLnP As Single
        Dim cdLnPcrit As Single
        Dim cdLPcrit As Single
        Dim dlc As Single
        Dim dlc_no_ponding_unfact As Single
        Dim dlc_SuperPonding As Single
        Dim dlcD As Single
        Dim dlcp As Single
        Dim dlcP_case1 As Single
        Dim dlcP_case2 As Single
        Dim dlcP_case3 As Single
        Dim dlcp_SuperPonding As Single
        Dim dlcW As Single
        Dim dld As Single
        Dim idL As Single
        Dim idLA As Single
        Dim ilc As Single
        Dim ild As Single
        Dim ilo As Single
        Dim ilp As Single
        Dim NFL As Single
        Dim reinft As Single
        Dim scs As Single
        Dim sfi As Single
        Dim ssd As Single
        Dim tdL As Single
        Dim tdLA As Single
    End Structure

    Partial Public Structure currentProject
        ''' <summary>
        ''' icode is a plain Integer, so comparisons with design_code work by value.
        ''' </summary>
        Public icode As Integer
        ''' <summary>
        ''' iLocale is typed as en_locale, so its default is 0, L06_other.
        ''' </summary>
        Public iLocale As en_locale
        Public iNAD As lorvaraEurocodeTypes.common.types.en_EC_NADs
    End Structure

    ' The PIM results of the EC and AS/NZS analyses, one per load combination.
    Public Structure rslt_pim_type
        ''' <summary>
        ''' pim_results_type comes from Aslab_member_check_base; each field holds the result of one
        ''' load combination, as the names show.
        ''' </summary>
        Dim slab_res1_uls_lc1 As Aslab_member_check_base.pim_results_type
        Dim slab_res2_uls_lc2 As Aslab_member_check_base.pim_results_type
        Dim slab_res3_sls_deflection_imposed_occupancy_partitions As Aslab_member_check_base.pim_results_type
        Dim slab_res4_sls_deflection_imposed_additional_services_screeds_finishes As Aslab_member_check_base.pim_results_type
        Dim slab_res5_sls_deflection_dynamic As Aslab_member_check_base.pim_results_type
        Dim slab_res6_fire As Aslab_member_check_base.pim_results_type
    End Structure

    ' The engine's working state, filled from the PRISAVIA inputs by SetGlobalsFromProps.
    Public PrisaviaProject As PRISAVIA_DLL.PRISAVIA
    Public Deck As DeckDetails
    Public Slab As SlabDetails
    Public ufs As UnityFactors
    Public Bar As BarDetails
    Public Mesh As MeshDetails
    Public Stud As StudDetails
    Public Punch As PunchDetails
    Public Europsf As Europsf_factors
    Public ANZsf As ANZsf_factors
    Public UKpsf As UKpsf_factors
    Public AnOptions As AnalysisOptions
    Public Fibre As FibreOptions
    Public FibreDetails As fibre_details
    ''' <summary>
    ''' CS and NS are two separate values of one type, so writing one never changes the other.
    ''' </summary>
    Public CS, NS As ForcesAndResistances
    Public Fire As FireData
    Public lLoad As loadings
    Public rslt_pim As rslt_pim_type
    Public rslt_intermediate As Types_base.rslt_int
    ''' <summary>
    ''' double_equal is created with New when the module is first initialised, so it is never
    ''' Nothing unless it is reassigned.
    ''' </summary>
    Public double_equal As New BSDoubleEqualSpan

    ''' <summary>
    ''' In VB all six names take the trailing type, so each is a Single.
    ''' </summary>
    Public SPAN, SPAN1, SPAN2, SPAN3, propWidth, SupWidth As Single
    ''' <summary>
    ''' These are plain Integers, compared with the enums above by value. Each starts at 0, which is
    ''' DALREBEX's value for curVersion and matches no spanType_index member for SpanType.
    ''' </summary>
    Public SpanType, typeofdeck, curVersion As Integer
    Public conType As Short
    Public FBond_Lim, pdlim, Vdove As Single
    Public Call_Modify_MRCurve As Boolean
    ' Load table row counts and the construction stage being analysed (1 composite, 2 construction).
    Public NUMALL, NUMALR, conStage As Integer
    ' Points along the span for the analysis results, and of the fire result tables.
    Public nPoints As Integer = 51
    Public FireCalcPoints As Integer = 10
    Public FireCalcRPoints As Integer = 3
    ' Fire data (addFireData) and fibre fire data (addFireFibreData).
    Public FireDataArray(,) As Single
    Public FireDataCount, DataPts As Integer
    ''' <summary>
    ''' All four are Single arrays that are Nothing until sized.
    ''' </summary>
    Public Phi(), Mom_Res(), eav(), DeckForce() As Single
    ' Fire design results.
    Public FIL, FIL1, FIL2, Max_mom, Min_mom As Single
    Public FibreMaxSupMom, FibreMaxSpanMom, FibreMaxSpanLoc, FibreForceinSteelDeck As Single
    Public FibreAppliedShear, FibreShearBondCapacity, FibreBondUnityFactor As Single
    ''' <summary>
    ''' All flags start as False.
    ''' </summary>
    Public OutputBendingDeflectionTable, Out_fibre, Pass, SagFail, HogFail As Boolean
    Public Max_Stat, Bond_Stat, segS, numAD, numPtL As Integer
    Public cover, barpos, barpy, deckpy As Single
    Public UserselectedCalulateMinBar, UserselectedCalulateMinMesh As Boolean
    ''' <summary>
    ''' Both Strings start as Nothing.
    ''' </summary>
    Public Ver, IssueDate As String
    ''' <summary>
    ''' Both arrays are Nothing until sized.
    ''' </summary>
    Public Europsfdata(), ConcreteData() As Single
End Module
