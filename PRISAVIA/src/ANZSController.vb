' Runs a two-stage slab analysis. Analyse_ANZS resets shared state and derives material and bar
' properties. In the construction branch it finds effective spans and deck shear resistance, gets
' forces, deflection and ponding from calcCSForces_EC, copies them into CS, Deck and lLoad fields,
' and runs the design checks. In the normal branch it finds prop forces, fills NS deflections
' through calcPIMdeflection and runPIMethod, and runs the remaining checks. calcCSForces_EC solves
' seven patch-load arrangements with IEM_double_span or IEM_triple_span and reduces them with
' IEM_evaluate_envelope_forces. Every routine reads and writes module-level globals such as Slab,
' Deck, lLoad, CS, NS, strix and lError_Code, so the order of calls decides which values each step
' sees.
Imports MB.Gph
Imports MB.Wnd

Imports Helper_Graphics.Charts

Imports PRISAVIA.lorvaraANZSTypes
Imports PRISAVIA.mibeFen
Imports Aslab_member_check_base

Module ANZSController
    ''' <summary>
    ''' anCode selects the work. "CONS" runs the construction branch, "NORM" the normal branch and
    ''' "ALL" both. "INIT" only runs the resets. This routine clears FAIL itself only under INIT or
    ''' ALL, so for CONS or NORM the caller's incoming value stands unless a check or the final
    ''' error test sets it. Results go to CS, NS, Deck, Slab, lLoad and strix rather than to return
    ''' values.
    ''' </summary>
    Public Sub Analyse_ANZS(ByRef FAIL As Boolean, ByRef anCode As String)
        '
        '   Purpose: This routine controls the calculations
        '

        Dim actual_spacing As Single
        Dim RLd As Single
        Dim AzMesh As Single
        Dim NS_span As Single
        Dim fdyn As Single
        Dim clearSpanCS As Single
        Dim dTemp As Single
        Dim faifun As String = String.Empty
        Dim m1ok As Single
        Dim m1SLSNegLimit As Single
        Dim m1ULSLimit As Single
        Dim m1ULSNeg As Single
        Dim m1ULSPos As Single
        Dim mres As Single
        Dim mrp As Single
        Dim VR As Single
        Dim Vpunch_r As Single
        Dim Vpunch_1 As Single
        Dim Vpunch_2 As Single
        Dim VRd_punch As Single
        Dim ManNS As Single
        Dim AsCritical As Single
        Dim dum As Single
        Dim m1 As Single
        Dim x As Single

        ' original_spanType keeps the caller's modGLB.SpanType while the construction branch
        ' forces a single span. design2_request records that the override happened, so both the
        ' error exit and the end of that branch know to put the value back.
        Dim original_spanType As modGLB.spanType_index
        Dim design2_request As Boolean = False
        Dim pim_res6 As Aslab_member_check_base.pim_results_type = New Aslab_member_check_base.pim_results_type
        Dim pim_res7 As Aslab_member_check_base.pim_results_type = New Aslab_member_check_base.pim_results_type
        Dim pim_res8 As Aslab_member_check_base.pim_results_type = New Aslab_member_check_base.pim_results_type
        Dim noPropSpanCases As Integer = 0

        ' strix starts each call empty. The check routines and ShearResistance_EC all receive it
        ' ByRef.
        strix = String.Empty

        ' Initialize runs on every call before any branch. A NORM-only call therefore works from
        ' freshly initialised NS, CS and Fire values rather than from an earlier CONS run.
        NS.Initialize()
        CS.Initialize()
        Fire.initialize()

        ' outputReset runs only while InitFlag is True. Because the flag is cleared straight
        ' after, later calls skip it until other code sets the flag again.
        If InitFlag = True Then
            outputReset()
            InitFlag = False
        End If

        ' A CONS-only call zeroes the three stored deflections. INIT and ALL zero the same fields
        ' further down, together with wider resets.
        If anCode = "CONS" Then
            CS.def = 0
            CS.def1 = 0
            CS.defSuperPonding = 0
        End If

        'set the concrete characteristic cylinder strength (it is set
        'to the Australian value here, but can be manually overridden
        'in an input field for non-Australian applications). Various
        'material properties are calculated as a function of this strength.
        Dim fck As Double = Slab.fck
        'calculate the following output parameters: concrete characteristic cube strength,
        'and concrete short-term modulus of elasticity.
        '
        'First, acquire an instance of the ANZS_loading_and_material_options class.
        Dim _loading_and_material_options As mibeFen.ANZS_loading_and_material_options
        ' getConcreteStrength takes the density Slab.rhoD, fck and the concrete type, and returns
        ' fcu and Ecm through its ByRef arguments.
        _loading_and_material_options = New mibeFen.ANZS_loading_and_material_options
        'Specify the associated input parameters.
        Dim concrete_type As lorvaraANZSTypes.slab.types.ANZS_concrete_type
        ' Only slab.type 0 maps to NWC. For any other value, concrete_type keeps the enum's
        ' default value, and getConcreteStrength receives that.
        Select Case slab.type
            Case 0
                concrete_type = lorvaraANZSTypes.slab.types.ANZS_concrete_type.NWC
            Case Else
                '
                'to add new concrete types, such as HWC, insert cases here,
                'setting concrete_type as appropriate.
        End Select

        ' Both outputs start as NaN. If getConcreteStrength leaves one untouched, NaN rather than
        ' zero flows into the slab properties.
        Dim fcu As Double = Double.NaN
        Dim Ecm As Double = Double.NaN
        ' Afterwards Slab.fcu takes the derived fcu only when it is still zero, so a nonzero value
        ' set before this call is kept.
        _loading_and_material_options.getConcreteStrength(Slab.rhoD, fck, concrete_type, fcu, Ecm)
        'assign values to project variables from these values.
        If Slab.fcu = 0 Then Slab.fcu = fcu
        ' Slab.Ecm is always overwritten with the returned value divided by 1000. For example,
        ' 30000 becomes 30.
        slab.Ecm = Ecm / 1000

        ' INIT and ALL clear FAIL and the VB Err object, and zero the ufs fields, lLoad.dlcp and
        ' the deflection values. This keeps results from a previous analysis out of this one.
        If anCode = "INIT" Or anCode = "ALL" Then
            FAIL = False
            Err.Clear()
            ufs.cs = 0
            ufs.ns = 0
            ufs.def = 0
            lLoad.dlcp = 0
            CS.def = 0
            CS.def1 = 0
            CS.defSuperPonding = 0
        End If

        ' Bar.A is the circle area from the bar diameter, and Bar.Apm spreads it per 1000 of deck
        ' pitch. For example, dia 10 gives A ≈ 78.54, and with Deck.st = 300, Apm ≈ 261.8.
        ' runPIMethod later rebuilds the same per-metre figure from Bar.A.
        Bar.A = 3.1415926 * Bar.dia ^ 2 / 4
        Bar.Apm = Bar.A * 1000 / Deck.st

        Call getMeshdia()

        ' A zero modulus is replaced by the default. The EI products below and the prop-force
        ' deflection in calcPIMdeflection, which divides by Deck.Em, then never see zero.
        If Deck.Em = 0 Then
            Deck.Em = 200 '(kN/mm2)
        End If

        ' SPAN feeds calcNSLeff and the segment offset in runPIMethod. For a double or continuous
        ' arrangement the longer span governs, so SPAN1 = 3.2 and SPAN2 = 2.8 give SPAN = 3.2.
        If SpanType = spanType_index.stDOUBLEorCONTINUOUS Then
            SPAN = Math.Max(SPAN1, SPAN2)
        Else
            SPAN = SPAN1
        End If

        If anCode = "CONS" Or anCode = "ALL" Then

            ' conStage 1 is what calcLoads receives here. The normal branch repeats the call with
            ' 2, so lLoad holds this stage's loads only until then.
            conStage = 1

            'a simply supported construction stage is analysed as a single span
            If AnOptions.SimplySupportedCS Then
                ' The override comes before calcLoads and before noPropSpanCases is derived, so
                ' both see stSINGLE. It is undone after the checks, or just before the early exit
                ' on lError_Code.
                original_spanType = modGLB.SpanType
                modGLB.SpanType = spanType_index.stSINGLE 'force single span case.
                design2_request = True
            End If
            Call calcLoads(conStage, dum)

            Dim minmeshout As String
            minmeshout = ""
            Call MinimumMesh(FAIL, minmeshout)

            Dim StudCase As Boolean
            Dim strBMResMsg As String

            ' The span count is (Deck.Prop + 1) times the integer value of SpanType. With
            ' Deck.Prop = 1 and a SpanType of value 1 it is 2. calcCSForces_EC treats 1 as a
            ' simple span, 2 as two spans and anything larger with the three-span model.
            noPropSpanCases = (Deck.Prop + 1) * CInt(SpanType)

            StudCase = False

            strBMResMsg = String.Empty

            Dim seglength As Double = Double.NaN

            ' calcCSLeff returns the clear span and the effective segment length. The segment
            ' length becomes Deck.Leff and is passed to calcCSForces_EC as leff. clearSpanCS is
            ' also the span handed to chkEuroFire in the normal branch.
            calcCSLeff(SpanType, Deck.bearingW, Deck.h, SPAN, Deck.Prop, SupWidth, propWidth, noPropSpanCases, clearSpanCS, seglength)
            Deck.clearSpan = clearSpanCS
            Deck.Leff = seglength

            ' These characteristic loads go to calcCSForces_EC, which multiplies each by 1000
            ' before use. Gk1c is also the fallback for lLoad.dlc when no ponding pass ran. Both
            ' Gk1b arguments carry lLoad.ilc.
            Dim Gk1a As Double = lLoad.dld + lLoad.reinft
            Dim Gk1b_ilc As Double = lLoad.ilc
            Dim Gk1b_slc As Double = lLoad.ilc
            Dim Gk1c As Double = lLoad.dlcW 'not including the propped area
            Dim Gk1d_iLD As Double = lLoad.ild
            ' Sagging stiffness is Ix × Em × 1000. The hogging value uses Deck.Ixh when it is
            ' nonzero and falls back to Ix, so a zero Ixh makes the two equal. calcCSForces_EC
            ' divides both by 1000² before use.
            Dim EIsag As Double = Deck.Ix * Deck.Em * 1000
            Dim EIhog_noshear As Double = 0
            If Deck.Ixh <> 0 Then
                EIhog_noshear = Deck.Ixh * Deck.Em * 1000
            Else
                EIhog_noshear = Deck.Ix * Deck.Em * 1000
            End If
            Dim FvRd As Double
            Dim veffrd_cs As Double
            Dim veffrd_cs_inclided As Double

            ' ShearResistance_EC takes its design shear from CS.Va or CS.VaMMaxOverallShear. In
            ' this branch it runs before those fields are assigned from calcCSForces_EC, so it
            ' uses the values they hold at this point. Its V_bRd comes back in veffrd_cs, which is
            ' divided by 1000, stored as Deck.Vr and passed on as FvRd.
            Call ShearResistance_EC(noPropSpanCases, FvRd, veffrd_cs, veffrd_cs_inclided)
            veffrd_cs = veffrd_cs / 1000

            Deck.Vr = veffrd_cs

            'strength data for deck under super-imposed load only
            Dim isPondingApplied As Boolean = False
            Dim CSPondingStr As String = String.Empty
            Dim defC_calc As Double = Double.NaN
            ' The plastic moment is handed over as Mr, and calcCSForces_EC multiplies it by 1000
            ' for the redistribution calls.
            Dim MrP_calc As Double = Deck.MrP
            Dim isPondingRequired As Boolean = False
            ' def_lim_code receives pd_max, the largest pd of the seven arrangements, and Rmax_def
            ' receives the enveloped end reaction. For a single span calcCSForces_EC sets neither,
            ' so both stay 0.
            Dim def_lim_code As Double = 0
            ' The project version goes down to the force routines. There it can force the ponding
            ' pass and is passed on to each arrangement run.
            Dim cdLev As modGLB.curVersion_index = curProject.version
            Dim Rmax_def As Double = 0

            ' Check span ratios for bending and shear - note this applies only to two-span arrangements.
            If Math.Abs(SPAN1 - SPAN2) > 0.01 And Deck.Prop > 0 And SpanType = spanType_index.stDOUBLEorCONTINUOUS Then
                ' Props on unequal double spans end the call as failed. The tolerance is 0.01, so
                ' SPAN1 = 3.00 and SPAN2 = 3.02 with Deck.Prop = 1 fail. No SpanType restore is
                ' needed here, because a forced single span makes this test false.
                FAIL = True
                Exit Sub
            End If

            Dim use3SpanEqations As Boolean = False
            ' The flag marks a double arrangement with unequal spans. tLEFF1 then gets the long
            ' effective length and tLEFF2 the short one, which keeps the same extra length. For
            ' example, SPAN1 = 3.0, SPAN2 = 2.5 and Deck.Leff = 3.1 give tLEFF_short = 2.5 + (3.1
            ' − 3.0) = 2.6.
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then use3SpanEqations = True Else use3SpanEqations = False

            Dim tLEFF_long As Single
            Dim tLEFF_short As Single
            Dim tLEFF1 As Single
            Dim tLEFF2 As Single
            Dim tLEFF3 As Single

            If use3SpanEqations Then
                ' SPAN3 is cleared, and tLEFF3 stays at its default of 0 on this path.
                SPAN3 = 0
                tLEFF_long = Deck.Leff
                tLEFF_short = Math.Min(SPAN1, SPAN2) + (tLEFF_long - Math.Max(SPAN1, SPAN2))
                tLEFF1 = tLEFF_long
                tLEFF2 = tLEFF_short
            Else
                ' Equal spans give every used slot Deck.Leff and unused slots 0. For example,
                ' noPropSpanCases = 2 gives (Leff, Leff, 0), and any count above 2 fills all three
                ' slots.
                If noPropSpanCases = 1 Then
                    tLEFF1 = Deck.Leff
                    tLEFF2 = 0
                    tLEFF3 = 0
                ElseIf noPropSpanCases = 2 Then
                    tLEFF1 = Deck.Leff
                    tLEFF2 = tLEFF1
                    tLEFF3 = 0
                Else
                    tLEFF1 = Deck.Leff
                    tLEFF2 = tLEFF1
                    tLEFF3 = tLEFF1
                End If

            End If

            Dim Map, RLP, xmP, ManW, Mapn, RLM, VaW, VaMW As Double
            Dim VaWMaxReac, ManWMaxReac, VaMWMaxReac, VaMMaxOverallShear, VAMWMaxIntermShear, ManWMaxIntermShear As Double
            Dim ManSLS, VaSLSMaxHog, VaSLS, ManSLSMaxReac, RcUP As Double
            Dim defM_incl As Double
            Dim load_concetre_incl_ponding As Double
            Dim load_ponding_component As Double

            ' Arguments pair by position, so names differ. defM_incl lands in defC_excl, the
            ' deflection before ponding, and defC_calc lands in defC, the deflection after
            ' ponding. StudCase and strBMResMsg take FAIL and fail_reason, isPondingRequired takes
            ' isPondingApplied, and def_lim_code takes pd_max. Reordering any of these swaps
            ' results without a compile error.
            Call calcCSForces_EC(tLEFF1 _
                                , tLEFF2 _
                                , tLEFF3 _
                                , seglength _
                                , EIsag _
                                , EIhog_noshear _
                                , veffrd_cs _
                                , Slab.rhoW _
                                , MrP_calc _
                                , Deck.EIhog_k _
                                , Deck.EIhog_m _
                                , Europsf.gamg _
                                , Europsf.gamq _
                                , Gk1a _
                                , Gk1b_ilc _
                                , Gk1b_slc _
                                , Gk1c _
                                , Gk1d_iLD _
                                , noPropSpanCases _
                                , CInt(Deck.Prop) _
                                , CDbl(Deck.Em) _
                                , CDbl(Deck.Ix) _
                                , Map _
                                , RLP _
                                , xmP _
                                , ManW _
                                , Mapn _
                                , RLM _
                                , VaW _
                                , VaMW _
                                , VaWMaxReac _
                                , ManWMaxReac _
                                , VaMWMaxReac _
                                , VaMMaxOverallShear _
                                , VAMWMaxIntermShear _
                                , ManWMaxIntermShear _
                                , ManSLS _
                                , VaSLSMaxHog _
                                , VaSLS _
                                , ManSLSMaxReac _
                                , RcUP _
                                , defM_incl _
                                , defC_calc _
                                , load_concetre_incl_ponding _
                                , load_ponding_component _
                                , StudCase _
                                , strBMResMsg _
                                , isPondingRequired _
                                , def_lim_code _
                                , cdLev, Rmax_def)

            ' If calcCSForces_EC skipped the ponding pass, its two ponding outputs keep the zero
            ' they were declared with. dlc and dlcW then fall back to Gk1c; otherwise they take
            ' the load including ponding. lLoad.dlcp takes the ponding part either way.
            lLoad.dlcp = load_ponding_component
            lLoad.dlc = load_concetre_incl_ponding
            If load_concetre_incl_ponding = 0 Then
                lLoad.dlc = Gk1c
                lLoad.dlcW = Gk1c
            Else
                lLoad.dlc = load_concetre_incl_ponding
                lLoad.dlcW = load_concetre_incl_ponding
            End If

            ' The results are copied into CS for the checks below, and CS.Va repeats RLP. For a
            ' single span only Map and RLP come back from calcCSForces_EC, so the other fields
            ' receive the zero their locals were declared with.
            CS.Map = Map
            CS.RLP = RLP
            CS.Va = RLP
            CS.xmP = xmP
            CS.ManW = ManW
            CS.MaPn = Mapn
            CS.RLM = RLM
            CS.VaW = VaW
            CS.VaMW = VaMW

            CS.ManWMaxReac = ManWMaxReac
            CS.VaWMaxReac = VaWMaxReac
            CS.VaMWMaxReac = VaMWMaxReac
            CS.RaMaxEndReac = Rmax_def 'Rmax

            Dim NWC_selfweight_Plastic As Single
            ' This factored load adds gamg × (dld + reinft) to gamq × (dlc + 2 × ilc), using dlc
            ' as just updated with ponding.
            NWC_selfweight_Plastic = Europsf.gamg * (lLoad.dld + lLoad.reinft) + Europsf.gamq * (lLoad.dlc + 2 * lLoad.ilc)
            ' The plastic end reaction is w·Leff/2 − MrNResidual/Leff. For example, w = 10, Leff =
            ' 3 and MrNResidual = 6 give 15 − 2 = 13.
            CS.RaMaxEndReacPlastic = NWC_selfweight_Plastic * Deck.Leff / 2 - Deck.MrNResidual / Deck.Leff

            CS.VaMMaxOverallShear = VaMMaxOverallShear
            CS.VAMWMaxIntermShear = VAMWMaxIntermShear
            CS.ManWMaxIntermShear = ManWMaxIntermShear
            CS.ManSLS = ManSLS
            CS.VaSLSMaxHog = VaSLSMaxHog
            CS.VaSLS = VaSLS
            CS.ManSLSMaxReact = ManSLSMaxReac
            CS.RcUP = RcUP
            CS.def = defC_calc
            CS.def1 = defM_incl

            ' The ponding load is recomputed from CS.def1, which is the deflection before ponding,
            ' using the same formula as calcLoads_ponding. For example, rhoW = 2400 and def1 = 20
            ' give 9.81 × 2400 × 0.02 / 1.2 / 1000 ≈ 0.392. This is added onto whatever
            ' lLoad.dlc_SuperPonding already holds. The fire case of GetFactoredLoad_UDL_EC reads
            ' that total.
            Dim rhoW As Single = Slab.rhoW
            Dim defM As Single = (CS.def1) / 1000
            lLoad.dlcp_SuperPonding = 9.81 * rhoW * defM / 1.2 / 1000
            lLoad.dlc_SuperPonding = lLoad.dlc_SuperPonding + lLoad.dlcp_SuperPonding

            ' CShort rounds the Single pd_max to a whole number, using banker's rounding at .5.
            ' For example, 250.4 is stored as 250.
            CS.pdist = CShort(def_lim_code)
            AnOptions.isPondingApplied = isPondingRequired

            ' An error from the force calculation stops the branch before calcResistances and the
            ' checks. SpanType is restored first so the forced single span does not outlive the
            ' call.
            If lError_Code <> 0 Then
                If design2_request Then modGLB.SpanType = original_spanType
                Exit Sub
            End If

            ' Calculate the strengths
            Call calcResistances()

            ' Is the web crushing strength adequate?
            Call ANZSDesignChecks.chkWebCrush(FAIL, strix)

            ' Is the sagging / hogging bending strength adequate?
            Call ANZSDesignChecks.chkBM(FAIL, m1, x, m1ok, m1SLSNegLimit, m1ULSLimit, m1ULSNeg, m1ULSPos, mres, mrp, _
                        strix, pim_res6, pim_res7, noPropSpanCases)

            ' Is the vertical shear strength adequate?
            Call ANZSDesignChecks.chkV(FAIL, VR, m1ok, Vpunch_r, Vpunch_1, Vpunch_2, VRd_punch, mrp, strix)

            ' Is the pattern load being applied compatible with the earlier assumptions?
            If curProject.iLocale = en_locale.L07_Australia Then Call Au_ploadcheck(FAIL, strix)

            ' Is the vertical and bending shear interaction satisfactory?
            Call ANZSDesignChecks.chkBMV(FAIL, strix)

            ' Is the check for web crushing and bending moment OK?
            Call ANZSDesignChecks.chkWCandBM(FAIL, strix)

            ' The checks above run in a fixed order after calcResistances, each receiving FAIL and
            ' strix ByRef. This deflection check gets noPropSpanCases as derived under any forced
            ' single span.
            Call ANZSDesignChecks.chkCSDeflection(noPropSpanCases, FAIL, strix)

        End If

        ' The caller's SpanType is restored once the construction branch is done. The normal
        ' branch and later calls then see the original arrangement.
        If design2_request Then modGLB.SpanType = original_spanType

        ' Under permanent formwork the whole normal stage is skipped, including calcPIMdeflection,
        ' the dynamics check and the fire check.
        If Not AnOptions.PermanentFormwork Then
            If anCode = "NORM" Or anCode = "ALL" Then

                ' conStage 2 makes calcLoads refill lLoad for this stage, replacing the
                ' construction-stage values used above.
                conStage = 2

                'for the normal stage imposed load, bending, shear and deflection check
                Call calcLoads(conStage, dum)


                Dim dlc As Single = lLoad.dlc
                Dim IlR As Single = lLoad.reinft

                Dim dld As Single = lLoad.dld
                Dim Leff As Single
                Dim clsp As Single
                Dim noss As Integer = Deck.Prop

                ' calcNSLeff sets Slab.Leff and Slab.clearSpan. runPIMethod later calls it again
                ' with the same inputs and overwrites the same fields on every run.
                Call calcNSLeff(SPAN, SupWidth, typeofdeck, Deck.bearingW, Slab.h, Deck.yp, Leff, clsp)
                Slab.Leff = Leff
                Slab.clearSpan = clsp

                Dim Ll As Single
                Ll = Slab.Leff

                Dim ndef As Single
                ' ndef is CS.def from the construction branch when anCode is ALL. For a NORM-only
                ' call it is whatever CS.Initialize left.
                ndef = CS.def

                ' The count is recomputed because SpanType may have been restored since the
                ' construction branch, and a NORM call never ran that branch.
                noPropSpanCases = (Deck.Prop + 1) * CInt(SpanType)

                Dim fs2 As Single
                Dim Vpr As Single
                ' getPropForces gets the length per segment, so Leff = 6.0 with noPropSpanCases =
                ' 2 passes 3.0. Its outputs go to CS.defP and CS.Vpr, and calcPIMdeflection later
                ' reads CS.Vpr.
                Call getPropForces(noPropSpanCases, Slab.Leff / noPropSpanCases, dlc, IlR, dld, noss, ndef, fs2, Vpr)

                CS.defP = fs2
                CS.Vpr = Vpr

                Dim minmeshout As String
                minmeshout = ""
                Call MinimumMesh(FAIL, minmeshout)

                ' A nonzero lError_Code after MinimumMesh returns here, before the final update of
                ' FAIL.
                If lError_Code <> 0 Then Exit Sub
                ' A span count of −1 is passed here, and the first two rslt_pim load-combination
                ' results take the two result slots.
                Call ANZSDesignChecks.chkBM(FAIL, m1, x, m1ok, m1SLSNegLimit, m1ULSLimit, m1ULSNeg, m1ULSPos, mres, mrp, strix, rslt_pim.slab_res1_uls_lc1, rslt_pim.slab_res2_uls_lc2, -1)

                Dim AddBarReinf As Single = 0
                ' MinimumTransverseBar also rewrites columns 14 and 15 of lLoad.all and lLoad.ALR.
                ' Only its area result is kept on Bar.
                Call MinimumTransverseBar(AddBarReinf)
                Bar.Area_transv_reinf_concentr_load = AddBarReinf

                Call ANZSDesignChecks.chkShearBond(FAIL, mrp, strix)
                Call ANZSDesignChecks.chkV(FAIL, VR, m1ok, Vpunch_r, Vpunch_1, Vpunch_2, VRd_punch, mrp, strix)
                Call ANZSDesignChecks.chkPunchShear(m1ok, ManNS, AsCritical, mrp, faifun, actual_spacing, RLd, AzMesh, NS_span, strix)

                Dim S2leff As Single
                S2leff = Slab.Leff
                ' calcPIMdeflection runs the three serviceability combinations through runPIMethod
                ' and fills the NS deflection fields ahead of chkNSDeflection and chkDynamics.
                ' Each run also rewrites Slab.Leff.
                Call calcPIMdeflection(S2leff)

                Call ANZSDesignChecks.chkNSDeflection(FAIL, strix)

                Call ANZSDesignChecks.chkDynamics(FAIL, fdyn, strix)

                ' With fibre reinforcement, Fibre.Flag set and no fire data rows, an error code
                ' offset from vbObjectError is raised. Reset is called and the routine returns
                ' before the fire check.
                If (Slab.reinfType = reinforcement_type.rtFibre) Then
                    If (FireDataCount = 0 And Fibre.Flag) Then
                        lError_Code = vbObjectError + 2001
                        lError_Message = "Fire fibre data were not supplied."
                        lError_Source = "Method: " & "Analyse" & " Module: " & "Analysis 1.vb"
                        FAIL = True
                        Reset()
                        Exit Sub
                    End If
                End If

                ' clearSpanCS comes from calcCSLeff in the construction branch of this call. After
                ' a NORM-only call it is still zero.
                Call ANZSDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, dTemp, clearSpanCS, rslt_pim.slab_res6_fire)

                If (lError_Code <> 0) Then
                    Exit Sub
                End If


            End If
        End If

        ' Any error code still set at the end marks the run as failed. The early returns above
        ' leave before this test.
        If lError_Code <> 0 Then
            FAIL = True
        End If

    End Sub

    ''' <summary>
    ''' Runs three serviceability combinations through runPIMethod and keeps the peak of each as
    ''' NS.def, NS.defA and NS.defD, plus the per-node arrays. It then adds the deflection caused by
    ''' the prop force and spreads that along the span. L is the span for the prop-force term; the
    ''' normal branch passes Slab.Leff. runPIMethod sets Deck.Ix_Long, which this routine reads
    ''' afterwards.
    ''' </summary>
    Public Sub calcPIMdeflection(ByVal L As Single)

        ' maxUF through Av are scratch outputs shared by all three runs. Only the rslt_pim result
        ' objects are read afterwards.
        Dim maxUF As Double = Double.NaN
        Dim bem As ArrayList = Nothing
        Dim bev As ArrayList = Nothing
        Dim UF As ArrayList = Nothing
        Dim total_udl As Single
        Dim Av As Double
        Dim datahelper As lorvaraANZSSupportCalcs.lorvara_cls_utils = New lorvaraANZSSupportCalcs.lorvara_cls_utils

        '
        'SLS deflection max of imposed / occupancy loads and partitions
        '
        Call runPIMethod(en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                         rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions, maxUF, bem, bev, UF, total_udl, Av)

        ' The stored value is the largest deflection that get_maximum_of_arrayList finds,
        ' multiplied by 1000.
        NS.def = datahelper.get_maximum_of_arrayList(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection) * 1000

        '
        'SLS deflection max of imposed additional services / screed / finishes
        '
        Call runPIMethod(en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
        rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes, maxUF, bem, bev, UF, total_udl, Av)
        NS.defA = datahelper.get_maximum_of_arrayList(rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes.deflection) * 1000

        '
        'SLS deflection dynamic
        '
        Call runPIMethod(en_load_combination.sls_deflection_dynamic, _
        rslt_pim.slab_res5_sls_deflection_dynamic, maxUF, bem, bev, UF, total_udl, Av)

        NS.defD = datahelper.get_maximum_of_arrayList(rslt_pim.slab_res5_sls_deflection_dynamic.deflection) * 1000


        ' The node count comes from the occupancy result, and the other two results are copied
        ' into arrays of that size. ArrayList.CopyTo throws if either holds more entries, so the
        ' three runs must yield equal element counts.
        Dim NumNodes As Integer = rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection.Count
        ReDim NS.defii(NumNodes - 1)
        ReDim NS.defAi(NumNodes - 1)
        ReDim NS.defDi(NumNodes - 1)
        rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection.CopyTo(NS.defii)
        rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes.deflection.CopyTo(NS.defAi)
        rslt_pim.slab_res5_sls_deflection_dynamic.deflection.CopyTo(NS.defDi)

        ' For one prop the expression is Vpr·(1000L)³/(48·Em·Ix_Long), the familiar midspan form
        ' for a central point load. Two props use a fixed coefficient instead of 1/48. A Deck.Prop
        ' outside 0 to 2 leaves NS.defpr as it was.
        If Deck.Prop = 0 Then
            NS.defpr = 0
        ElseIf Deck.Prop = 1 Then 'Single Propped
            'Effect of Deflection due to Vpr (downward) : Dlimit due to Vpr (mm)
            NS.defpr = 1 / 48 * CS.Vpr * (L * 1000) ^ 3 / Deck.Em / Deck.Ix_Long
        ElseIf Deck.Prop = 2 Then 'Double Propped
            'Effect of Deflection due to Vpr (downward) : Dlimit due to Vpr (mm)
            NS.defpr = 0.035493827160493825 * CS.Vpr * (L * 1000) ^ 3 / Deck.Em / Deck.Ix_Long
        End If


        ReDim NS.defPropRem(NumNodes - 1)
        Dim Q_multi, DQ_multi, X_single As Single
        If Deck.Prop = 0 Then
            'no prop removal effect for an unpropped slab
        Else
            ' The uniform-load deflection shape spreads defpr along the span. At midspan x = L/2,
            ' the bracket is 2L·L³/8 − L⁴/16 − L⁴/2 = −5L⁴/16, so DQ_multi = 5L⁴/384 × 10⁹, which
            ' equals Q_multi, and the entry is defpr/1000. At x = 0 the entry is 0. Element
            ' centroids must use the same units as Slab.clearSpan.
            Q_multi = 5 / 384 * Slab.clearSpan * (Slab.clearSpan * 1000) ^ 3
            For mm As Integer = 0 To NumNodes - 1
                X_single = CSng(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin(mm))
                DQ_multi = -1 / 24 * (2 * Slab.clearSpan * X_single ^ 3 - X_single ^ 4 - Slab.clearSpan ^ 3 * X_single) * 10 ^ 9
                NS.defPropRem(mm) = DQ_multi / Q_multi * NS.defpr / 1000
            Next
        End If

    End Sub

    ''' <summary>
    ''' Builds the load segments for one combination, computes the slab's second moments, sets up an
    ''' EC_slab_PIM and runs it. The full result goes to slab_res, and the other ByRef outputs are
    ''' read from it. It writes Slab.Leff, Slab.clearSpan, the Ix values on Slab and Deck and, for
    ''' fire, Fire.total_UDL.
    ''' </summary>
    Public Sub runPIMethod(ByVal LC As en_load_combination, _
                         ByRef slab_res As Aslab_member_check_base.pim_results_type, _
                         ByRef maxUF As Double, _
                         ByRef bem As ArrayList, _
                         ByRef bev As ArrayList, _
                         ByRef ufs As ArrayList, _
                         ByRef total_udl As Single, _
                         ByRef Av As Double)

        Dim EC_combination_udl_f_gG_inc_1 As Single
        Dim EC_combination_udl_f_gG_inc_2 As Single
        Dim EC_combination_udl_f_gQ_o_inc_1 As Single
        Dim EC_combination_udl_f_gQ_o_inc_2 As Single
        Dim EC_combination_udl_f_gQ_1_inc_1 As Single
        Dim EC_combination_udl_f_gQ_1_inc_2 As Single
        Dim EC_combination_udl_f_gQ_2_inc_1 As Single
        Dim ILR_udl_local As Single

        Dim num_eval As Integer = 0
        Dim line_index As Integer
        Dim im As Integer

        Dim load_segment_pt_set() As ANZS_slab_member_check.EC_slab_PIM.pim_point_indx
        Dim factored_ALL() As Single
        Dim factored_ALR() As Single
        Dim Leff As Single
        Dim clsp As Single

        ' The six listed combinations carry line loads, so they need one UDL segment plus one per
        ' ALL and ALR row. For example, NUMALL = 2 and NUMALR = 1 give 4 segments; any other
        ' combination gets the UDL segment alone.
        Select Case LC
            Case en_load_combination.EC_lc1, _
                 en_load_combination.EC_lc2, _
                 en_load_combination.fire, _
                 en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                 en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                 en_load_combination.sls_deflection_dynamic
                'udl plus line loads
                num_eval = 1 + NUMALL + NUMALR
            Case Else
                num_eval = 1
        End Select

        ' Each segment gets exactly two points, a start and an end. ReDim Preserve grows the array
        ' by one per pass, so index im exists before its point array is sized.
        line_index = 2
        For im = 0 To num_eval - 1

            ReDim Preserve load_segment_pt_set(im)

            ReDim Preserve load_segment_pt_set(im).pt(line_index - 1)

        Next
        '
        '1. Form UDL loadsets
        '
        Call GetFactoredLoad_UDL_EC(LC, _
                                    EC_combination_udl_f_gG_inc_1, _
                                    EC_combination_udl_f_gG_inc_2, _
                                    EC_combination_udl_f_gQ_o_inc_1, _
                                    EC_combination_udl_f_gQ_1_inc_1, _
                                    EC_combination_udl_f_gQ_2_inc_1, _
                                    EC_combination_udl_f_gQ_o_inc_2, _
                                    EC_combination_udl_f_gQ_1_inc_2, _
                                    ILR_udl_local)


        ' The call fills the locals by position: dld→gG_inc_1, dlc→gG_inc_2, ilo→gQ_o_inc_1,
        ' scs→gQ_1_inc_1, sfi→gQ_2_inc_1, ilp→gQ_o_inc_2, ssd→gQ_1_inc_2 and reinf→ILR_udl_local.
        ' total_udl starts as the sum of all eight, which is the value the fire and ULS
        ' combinations keep.
        total_udl = EC_combination_udl_f_gG_inc_1 _
                    + EC_combination_udl_f_gG_inc_2 _
                    + ILR_udl_local _
                    + EC_combination_udl_f_gQ_o_inc_1 _
                    + EC_combination_udl_f_gQ_o_inc_2 _
                    + EC_combination_udl_f_gQ_1_inc_1 _
                    + EC_combination_udl_f_gQ_2_inc_1 _
                    + EC_combination_udl_f_gQ_1_inc_2
        If LC = en_load_combination.fire Then
            Fire.total_UDL = total_udl
        End If

        ' The serviceability combinations replace the sum. Occupancy uses ilo + ilp, and
        ' services/screeds/finishes uses scs + sfi + ssd. Dynamic uses 0.1 × (ilo + ilp) plus
        ' every other component. For example, ilo = 3, ilp = 1 and the rest zero give 4 and 0.4.
        Dim Psi_occ As Single = 0.1
        Select Case LC
            Case en_load_combination.sls_deflection_imposed_occupancy_partitions
                total_udl = EC_combination_udl_f_gQ_o_inc_1 + EC_combination_udl_f_gQ_o_inc_2
            Case en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes
                total_udl = EC_combination_udl_f_gQ_1_inc_1 + EC_combination_udl_f_gQ_1_inc_2 + EC_combination_udl_f_gQ_2_inc_1
            Case en_load_combination.sls_deflection_dynamic
                total_udl = Psi_occ * (EC_combination_udl_f_gQ_o_inc_1 + EC_combination_udl_f_gQ_o_inc_2) + EC_combination_udl_f_gG_inc_1 + EC_combination_udl_f_gG_inc_2 + ILR_udl_local + EC_combination_udl_f_gQ_2_inc_1 + EC_combination_udl_f_gQ_1_inc_1 + EC_combination_udl_f_gQ_1_inc_2
        End Select
        '
        '2. Form line loads
        ReDim factored_ALL(NUMALL)
        ' The arrays are sized NUMALL + 1 and NUMALR + 1 so that indices 1..N match the lLoad
        ' rows; index 0 stays unused.
        ReDim factored_ALR(NUMALR)

        ' Only these combinations get factored line loads. The segment-building block below uses
        ' the same test, so other combinations never read the zero arrays.
        If LC = en_load_combination.EC_lc1 Or
            LC = en_load_combination.EC_lc2 Or
            LC = en_load_combination.fire Or
            LC = en_load_combination.sls_deflection_imposed_occupancy_partitions Or
            LC = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Or
            LC = en_load_combination.sls_deflection_dynamic Then


            Call getFactoredLoadEC_Additional(LC,
                                        factored_ALL,
                                        factored_ALR)
        End If

        ' Effective span and clear span are recomputed on every run, so Slab.Leff always reflects
        ' the current SPAN and deck inputs.
        Call calcNSLeff(SPAN, _
                        SupWidth, _
                        typeofdeck, _
                        Deck.bearingW, _
                        Slab.h, _
                        Deck.yp, _
                        Leff, _
                        clsp)

        Slab.Leff = Leff
        Slab.clearSpan = clsp

        Dim Lef As Double = Double.NaN
        ' Fire uses Fire.Leff as the span, and every other combination uses the Slab.Leff just
        ' computed.
        Select Case LC
            Case en_load_combination.fire
                Lef = Fire.Leff
            Case Else
                Lef = Slab.Leff
        End Select

        'Form the Slab Segments

        Dim startx As Double
        ' startx is half the difference between SPAN and the effective span, and line-load
        ' positions are shifted by it after dividing by 1000. For example, SPAN = 3.0 and Lef =
        ' 2.9 give startx = 0.05, so a load from 1200 to 1800 runs from 1.15 to 1.75. Positions
        ' that would fall below 0 are clamped to 0.
        startx = (SPAN - Lef) / 2
        ' Segment 0 is the UDL over the whole effective span, at unit loading width and with the
        ' same value at both ends.
        load_segment_pt_set(0).pt(0).coord = 0
        load_segment_pt_set(0).pt(0).type = Aslab_member_check_base.pim_pttype.ptStart
        load_segment_pt_set(0).pt(0).load_value = total_udl

        load_segment_pt_set(0).pt(1).coord = Lef
        load_segment_pt_set(0).pt(1).type = Aslab_member_check_base.pim_pttype.ptEnd
        load_segment_pt_set(0).pt(1).load_value = total_udl

        load_segment_pt_set(0).loading_width = 1
        load_segment_pt_set(0).perpendicular = False
        load_segment_pt_set(0).load_type = ANZS_slab_member_check.EC_slab_PIM.en_load_type.full_UDL
        load_segment_pt_set(0).WidthLimitSlabEdge = 1

        If LC = en_load_combination.EC_lc1 Or
            LC = en_load_combination.EC_lc2 Or
            LC = en_load_combination.fire Or
            LC = en_load_combination.sls_deflection_imposed_occupancy_partitions Or
            LC = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Or
            LC = en_load_combination.sls_deflection_dynamic Then


            Dim iil As Integer = 0
            Dim ilin As Integer = 0
            ' ALL rows fill segments 1..NUMALL. Columns 4 and 5 give the start and end, column 2
            ' the loading width and column 13 the edge width limit, each divided by 1000. iil
            ' tracks the lLoad row and ilin the segment; ilin carries on into the ALR loop.
            For eline As Integer = 1 To NUMALL
                iil = iil + 1
                ilin = ilin + 1

                load_segment_pt_set(ilin).pt(0).coord = Math.Max(lLoad.all(iil, 4) / 1000 - startx, 0)
                load_segment_pt_set(ilin).pt(0).type = Aslab_member_check_base.pim_pttype.ptStart
                load_segment_pt_set(ilin).pt(0).load_value = factored_ALL(iil)


                load_segment_pt_set(ilin).pt(1).coord = Math.Max(lLoad.all(iil, 5) / 1000 - startx, 0)
                load_segment_pt_set(ilin).pt(1).type = Aslab_member_check_base.pim_pttype.ptEnd
                load_segment_pt_set(ilin).pt(1).load_value = factored_ALL(iil)

                load_segment_pt_set(ilin).loading_width = lLoad.all(iil, 2) / 1000
                load_segment_pt_set(ilin).perpendicular = False
                load_segment_pt_set(ilin).load_type = ANZS_slab_member_check.EC_slab_PIM.en_load_type.line_load
                load_segment_pt_set(ilin).WidthLimitSlabEdge = lLoad.all(iil, 13) / 1000

            Next
            Dim iii As Integer = 0
            ' ALR rows follow, centred on column 4 with total width from column 2. For example,
            ' column 4 = 1500, column 2 = 400 and startx = 0.05 give 1.25 to 1.65. They are marked
            ' perpendicular and get unit loading width and a fixed edge limit.
            For eline As Integer = 1 To NUMALR
                iii = iii + 1
                ilin = ilin + 1
                'load whole slab width for ANZS
                load_segment_pt_set(ilin).pt(0).coord = Math.Max((lLoad.ALR(iii, 4) - lLoad.ALR(iii, 2) / 2) / 1000 - startx, 0)
                load_segment_pt_set(ilin).pt(0).type = Aslab_member_check_base.pim_pttype.ptStart
                load_segment_pt_set(ilin).pt(0).load_value = factored_ALR(iii)

                load_segment_pt_set(ilin).pt(1).coord = Math.Max((lLoad.ALR(iii, 4) + lLoad.ALR(iii, 2) / 2) / 1000 - startx, 0)
                load_segment_pt_set(ilin).pt(1).type = Aslab_member_check_base.pim_pttype.ptEnd
                load_segment_pt_set(ilin).pt(1).load_value = factored_ALR(iii)
                load_segment_pt_set(ilin).loading_width = 1
                load_segment_pt_set(ilin).perpendicular = True
                load_segment_pt_set(ilin).load_type = ANZS_slab_member_check.EC_slab_PIM.en_load_type.line_load
                load_segment_pt_set(ilin).WidthLimitSlabEdge = 99000
            Next

        End If

        Dim load_segment_pt_set_area() As ANZS_slab_member_check.EC_slab_PIM.pim_point_indx
        ' Arrays are reference types, so this is a second name for the same array, not a copy.
        load_segment_pt_set_area = load_segment_pt_set

        '
        'section properties
        '
        Dim Ixu As Double
        Dim Ixc As Double
        ' Mode 1 feeds Ix_mean. A deep deck uses the second returned value alone, and other decks
        ' average the pair, so 10e6 and 6e6 give 8e6.
        Call ElasPro(Ixu, Ixc, 1)
        Slab.Ixu = Ixu
        Slab.Ixc = Ixc
        Dim ixmean As Double
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            ixmean = Ixc
        Else
            ixmean = (Ixu + Ixc) / 2
        End If
        Deck.Ix_mean = ixmean
        Slab.Ix_mean = ixmean

        '
        'For dynamic deflection we need to reduce I as
        'Ideflect=0.75.I_short term
        '
        Dim Ixu_dyn As Double
        Dim Ixc_dyn As Double
        Call ElasPro(Ixu_dyn, Ixc_dyn, 2)
        Dim Ixmean_dyn As Double
        Ixmean_dyn = Ixc_dyn
        Deck.Ix_dyn = Ixmean_dyn


        Dim Ixu_Long As Double
        Dim Ixc_Long As Double
        ' Mode 3 sets Deck.Ix_Long. calcPIMdeflection reads it for the prop-force deflection,
        ' which is why its first runPIMethod call must come first.
        Call ElasPro(Ixu_Long, Ixc_Long, 3)
        Dim Ix_Long As Double
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            Ix_Long = Ixc_Long
        Else
            Ix_Long = (Ixu_Long + Ixc_Long) / 2
        End If
        Deck.Ix_Long = Ix_Long

        '
        ' NOW GO TEST ALL THESE FORCE SYSTEMS
        ' includes shear area required for deflection analysis.
        '
        Dim ts_ec_pim As New ANZS_slab_member_check.EC_slab_PIM


        ts_ec_pim.LoadSegments = load_segment_pt_set_area
        ts_ec_pim.slab_span = Lef
        ' Lengths passed to the slab model are divided by 1000, areas by 10⁶, and strengths and
        ' the plastic moment are scaled as shown.
        ts_ec_pim.depth_of_concrete_above_ribs = (Slab.h - Deck.h) / 1000
        ts_ec_pim.Ap_profile_gross_area = Deck.Ap / 1000000


        ts_ec_pim.fypd = Deck.py * 1000

        Dim As_stud As Double = Double.NaN

        ' This repeats the per-metre bar area Bar.A × 1000 / Deck.st, then divides by 10⁶. For
        ' example, A = 78.54 and st = 300 give 2.618e-4.
        As_stud = Bar.A * 1000 / Deck.st / 1000000

        ts_ec_pim.Abar_bar_reinf_area = As_stud 'bar reinforcement area per metre

        Dim Aperdeck As Double = Deck.Ape / 1000000

        ' yypd is the area-weighted centroid of the bar and deck areas. For example, 2.618e-4 at
        ' yr = 100 and 1.2e-3 at yp = 30 give 0.06218 / 0.0014618 ≈ 42.5. If both areas are zero
        ' the result is NaN.
        Dim yypd As Double = (As_stud * Bar.yr + Aperdeck * Deck.yp) / (As_stud + Aperdeck)

        ts_ec_pim.fybar = Bar.py * 1000

        ts_ec_pim.tau_uRd = Deck.tau * 1000

        ' The design concrete strength is fck × 1000 / gamc. For example, fck = 32 and gamc = 1.5
        ' give about 21333.
        ts_ec_pim.fcd = Slab.fck * 1000 / Europsf.gamc


        ts_ec_pim.Ape_effective_area_of_steel_sect = Deck.Ape / 1000000

        ts_ec_pim.depth_of_deck = Deck.h / 1000

        ts_ec_pim.deck_ENA_dist_from_bottom_of_deck = yypd / 1000
        ts_ec_pim.deck_PNA_dist_from_bottom_of_deck = Deck.PNA / 1000

        ts_ec_pim.depth_of_finishes = Slab.hs / 1000


        ts_ec_pim.Mpa_design_plastic_resist_moment_eff_sect = Deck.MrP

        ' Both side width limits are fixed values, independent of any input.
        ts_ec_pim.Slab_Width_limit_Side1 = 100000
        ts_ec_pim.Slab_Width_limit_Side2 = 100000
        ts_ec_pim.sheet_thickness = Deck.t / 1000

        ' num_of_studs counts whole pitches per 1000, while the per-metre value keeps the
        ' fraction. For example, Stud.No = 1 and st = 300 give 3 and 3.333. Without studs both are
        ' zero.
        If Stud.Use Then
            ts_ec_pim.num_of_studs = Stud.No * Math.Floor(1000.0 / Deck.st)
            ts_ec_pim.num_of_studs_per_meter = Stud.No * (1000.0 / Deck.st)
        Else
            ts_ec_pim.num_of_studs = 0
            ts_ec_pim.num_of_studs_per_meter = 0

        End If

        ' The end distance is 1.65 × stud diameter / 1000. It is set whether or not studs are
        ' used.
        ts_ec_pim.dist_of_studs_from_end_of_sheeting = 1.65 * Stud.dia / 1000
        ts_ec_pim.dia_of_studs = Stud.dia / 1000

        ' E is scaled by 10⁶ and Imajor by 10⁻¹². The dynamic combination uses Ix_dyn and the
        ' others listed use Ix_mean. Any combination not listed leaves Imajor as the class holds
        ' it.
        ts_ec_pim.youngMod = Deck.Em * 1000000
        Select Case LC
            Case en_load_combination.EC_lc1, en_load_combination.EC_lc2, en_load_combination.fire
                ts_ec_pim.Imajor = Deck.Ix_mean / 1000000000000L

            Case en_load_combination.sls_deflection_dynamic
                ts_ec_pim.Imajor = Deck.Ix_dyn / 1000000000000L
            Case en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes
                ts_ec_pim.Imajor = Deck.Ix_mean / 1000000000000L

            Case en_load_combination.sls_deflection_imposed_occupancy_partitions
                ts_ec_pim.Imajor = Deck.Ix_mean / 1000000000000L

        End Select

        ' The deck's shear method is converted by value to the other enum type. The EC_slab_PIM
        ' default property then runs the analysis with it.
        Dim interaction As modGLB.en_longShearMeth
        interaction = Deck.LongShearMeth

        'Do the calcs for both shear and moment
        slab_res = ts_ec_pim(CType(interaction, lorvaraANZSTypes.slab.types.en_longShearMeth))

        'return some values for general use
        maxUF = slab_res.UF_max
        ' These outputs are taken straight from the result object, so the ArrayLists belong to
        ' slab_res.
        bem = slab_res.bem_for_moment_and_longShear
        bev = slab_res.bev_for_vertical_shear
        ufs = slab_res.UF_pim
        Av = slab_res.results_shear_diagram_area

    End Sub
    ''' <summary>
    ''' Works out deck web geometry from Deck.st, wcr, wtr, h and t, takes a design shear from CS
    ''' and passes everything to EC_CS_slab_Shear_resist_Cross_section. fbv, V_bRd and UF come back
    ''' through that call's ByRef arguments. nospans only chooses which CS shear is used.
    ''' </summary>
    Public Sub ShearResistance_EC(ByVal nospans As Integer, _
                                  ByRef fbv As Double, _
                                  ByRef V_bRd As Double, _
                                  ByRef UF As Double)

        Dim slab_check As New ANZS_slab_section_check
        Dim slab_web_type As lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support

        ' The unstiffened web type is always used.
        slab_web_type = lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening

        slab_web_type = lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening

        Dim wcmid_i As Double

        ' wcmid_i is half of (st − wcr + wtr), divided by 1000. For example, st = 300, wcr = 120
        ' and wtr = 60 give 240 / 2 / 1000 = 0.12.
        wcmid_i = ((Deck.st - Deck.wcr) + Deck.wtr) / 2 / 1000

        ' The inclined web length is the hypotenuse of the horizontal run wcmid_i − wtr/1000 and
        ' the height (h − t)/1000. With the numbers above, h = 60 and t = 1, this is √(0.06² +
        ' 0.059²) ≈ 0.0841.
        Dim rib_depth As Double = Math.Sqrt((wcmid_i - Deck.wtr / 1000) ^ 2 + _
                             (Deck.h / 1000 - Deck.t / 1000) ^ 2)


        Dim h_web As Double = (Deck.h - Deck.t) / 1000
        ' Calculate the reaction in the support/sheeting, finding boundary angle first in radians
        Dim bnd_angle As Double
        ' When wtr exceeds st − wcr, the horizontal run is half the excess divided by 1000;
        ' otherwise it is the same run as for the web length. In the example, 60 < 180, so the
        ' angle is atan(0.059 / 0.06) ≈ 44.5°, passed on in degrees. A zero run makes Atan receive
        ' infinity and return 90°.
        Dim opposite_side As Double = (Deck.st - Deck.wcr)
        Dim rslt As Types_base.rslt_int
        If (Deck.wtr > opposite_side) Then
            Dim middleofsheet_to_start_of_sweep As Double = (Deck.wtr - opposite_side) / 2000
            bnd_angle = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (middleofsheet_to_start_of_sweep))
        Else
            bnd_angle = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (wcmid_i - Deck.wtr / 1000))
        End If

        Dim teta As Double = Deck.t / 1000
        ' The partial factor handed to the section check is ANZsf.phi_v.
        Dim gammaM0 As Double = ANZsf.phi_v
        Dim VEd As Double = Double.NaN

        ' A single span uses CS.Va, and any other count uses the enveloped maximum shear, both
        ' multiplied by 1000.
        If nospans = 1 Then 'if simply supported only one span
            VEd = CS.Va * 1000
        Else
            VEd = CS.VaMMaxOverallShear * 1000
        End If

        ' py is scaled by 10⁶ and Em by 10⁹. The width passed to the check is the full pitch
        ' st/1000, not wcmid_i.
        Dim ff_yp As Double = Deck.py * 1000000
        Dim E_deck As Double = Deck.Em * 1000 ^ 3
        Dim wcmid_i_adjusted As Double = Deck.st / 1000
        Dim bounda As Double = bnd_angle * 180 / Math.PI


        slab_check.EC_CS_slab_Shear_resist_Cross_section(h_web _
                                         , rib_depth _
                                         , wcmid_i_adjusted _
                                         , teta _
                                         , bounda _
                                         , gammaM0 _
                                         , VEd _
                                         , ff_yp _
                                         , E_deck _
                                         , slab_web_type _
                                         , fbv _
                                         , V_bRd _
                                         , UF _
                                         , strix _
                                         , rslt _
                                         )


    End Sub
    ''' <summary>
    ''' Adds a ponding load to the concrete load. Ponding = 9.81 × rho × (defC / 1000) / 1.2 / 1000.
    ''' For example, rho = 2400, defC = 15 and a base load of 3.0 give 0.2943 and 3.2943. A zero
    ''' deflection adds nothing.
    ''' </summary>
    Public Sub calcLoads_ponding(ByVal rho As Double, _
                                 ByVal defC As Double, _
                                 ByVal load_concrete_excl_ponding As Double, _
                                 ByRef load_concrete_incl_ponding As Double, _
                                 ByRef load_ponding_component As Double)

        Dim defM As Double = defC / 1000
        load_ponding_component = 9.81 * rho * defM / 1.2 / 1000
        load_concrete_incl_ponding = load_ponding_component + load_concrete_excl_ponding
    End Sub
    Public Sub MinimumTransverseBar(ByRef AddBarReinf As Single)
        '**************************************************************************************************
        'Data: Area_transv_reinf_concentr_load
        'Result: bar reinforcement
        'Clause: 6.3.1.4
        'References:
        '      Minimum transversal reinforcement in hollow deck at position of concentrated
        '    loading (wheels, chairs ...)
        '**************************************************************************************************
        Dim Area_bar_reinf_transv As Single = 0
        Dim Li As Single
        Dim i As Integer
        Dim lc_reinf As Single
        Dim dist_to_edge As Single
        ' Columns 14 and 15 are cleared for every row, so only "L" rows can end up flagged.
        For i = 1 To NUMALL
            lLoad.all(i, 14) = 0
            lLoad.all(i, 15) = 0

            If lLoad.ALLt(i) = "L" Then
                Li = (lLoad.all(i, 5) - lLoad.all(i, 4)) / 1000
                lc_reinf = lLoad.all(i, 1) * Li
                dist_to_edge = lLoad.all(i, 1) / lLoad.all(i, 2) * 1000

                ' Li is the loaded length, lc_reinf the value times that length, and dist_to_edge
                ' column 1 over column 2, times 1000. For example, value 5 over 0–2000 gives
                ' lc_reinf = 10 > 7.5; with column 2 = 500, dist_to_edge = 10 > 5, so the flags
                ' are −1 and 3. Any flagged row raises the area to 0.2 × Deck.Ape.
                If lc_reinf > 7.5 Then
                    'Reinforcement transversal due to loading in addition to welded mesh
                    If (dist_to_edge > 5) Then
                        lLoad.all(i, 14) = -1
                        lLoad.all(i, 15) = 3
                    Else
                        lLoad.all(i, 14) = -1 'no. of transverse bar
                        lLoad.all(i, 15) = 1 'no of transverse mesh load
                    End If
                    Area_bar_reinf_transv = Math.Max(Area_bar_reinf_transv, 0.2 * Deck.Ape)
                ElseIf dist_to_edge > 5 Then
                    lLoad.all(i, 14) = -1
                    lLoad.all(i, 15) = 2
                    Area_bar_reinf_transv = Math.Max(Area_bar_reinf_transv, 0.2 * Deck.Ape)
                End If
            End If
        Next

        ' ALR rows use only the distance test. Above 5 they get the flags −1 and 2 and the area
        ' 0.2 × Deck.Ape; otherwise the area stays as it was.
        For i = 1 To NUMALR
            lLoad.ALR(i, 14) = 0
            lLoad.ALR(i, 15) = 0
            If lLoad.ALRt(i) = "L" Then
                dist_to_edge = lLoad.ALR(i, 1) / lLoad.ALR(i, 2) * 1000
                If dist_to_edge > 5 Then
                    Area_bar_reinf_transv = Math.Max(Area_bar_reinf_transv, 0.2 * Deck.Ape)
                    lLoad.ALR(i, 14) = -1
                    lLoad.ALR(i, 15) = 2
                Else
                    Area_bar_reinf_transv = Math.Max(Area_bar_reinf_transv, 0)
                End If
            End If
        Next

        ' The result is a running maximum, so it is 0.2 × Deck.Ape if any row qualified and 0 if
        ' none did.
        AddBarReinf = Area_bar_reinf_transv
    End Sub
    ''' <summary>
    ''' Factors each characteristic UDL component for the combination. For example, with ilo = 3,
    ''' gamq = 1.5 and psi0 = 0.7, lc1 gives 3.15 and lc2 gives 4.5; dld = 2 with gamg = 1.35 and xi
    ''' = 0.85 gives 2.295 under lc2. A combination with no matching case leaves the outputs as the
    ''' caller passed them.
    ''' </summary>
    Public Sub GetFactoredLoad_UDL_EC(ByVal EC_combination_case As en_load_combination, _
                              ByRef dld As Single, _
                              ByRef dlc As Single, _
                              ByRef ilo As Single, _
                              ByRef scs As Single, _
                              ByRef sfi As Single, _
                              ByRef ilp As Single, _
                              ByRef ssd As Single, _
                              ByRef reinf As Single)
        Select Case EC_combination_case
            Case en_load_combination.EC_lc1

                ' lc1 applies gamg to every permanent part and gamq × psi0 to the two imposed
                ' parts.
                dld = lLoad.dld * Europsf.gamg
                dlc = lLoad.dlc * Europsf.gamg
                ilo = lLoad.ilo * Europsf.gamq * Europsf.psi0
                scs = lLoad.scs * Europsf.gamg
                sfi = lLoad.sfi * Europsf.gamg
                ilp = lLoad.ilp * Europsf.gamq * Europsf.psi0
                ssd = lLoad.ssd * Europsf.gamg
                reinf = lLoad.reinft * Europsf.gamg


            Case en_load_combination.EC_lc2
                dld = lLoad.dld * Europsf.gamg * Europsf.xi
                dlc = lLoad.dlc * Europsf.gamg * Europsf.xi
                ilo = lLoad.ilo * Europsf.gamq
                scs = lLoad.scs * Europsf.gamg * Europsf.xi
                sfi = lLoad.sfi * Europsf.gamg * Europsf.xi
                ilp = lLoad.ilp * Europsf.gamq
                ssd = lLoad.ssd * Europsf.gamg * Europsf.xi
                reinf = lLoad.reinft * Europsf.gamg * Europsf.xi

            ' The three serviceability combinations all take unfactored values. runPIMethod then
            ' picks which parts to add up.
            Case en_load_combination.sls_deflection_imposed_occupancy_partitions,
                     en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes,
                     en_load_combination.sls_deflection_dynamic

                'SLS characteristic loads
                dld = lLoad.dld
                dlc = lLoad.dlc
                ilo = lLoad.ilo
                scs = lLoad.scs
                sfi = lLoad.sfi
                ilp = lLoad.ilp
                ssd = lLoad.ssd
                reinf = lLoad.reinft

            ' Fire takes the concrete load from lLoad.dlc_SuperPonding, scaled by rhoD/rhoW, and
            ' multiplies the two imposed parts by psi1.
            Case en_load_combination.fire
                dld = lLoad.dld
                dlc = lLoad.dlc_SuperPonding * Slab.rhoD / Slab.rhoW
                ilo = Europsf.psi1 * lLoad.ilo
                scs = lLoad.scs
                sfi = lLoad.sfi
                ilp = Europsf.psi1 * lLoad.ilp
                ssd = lLoad.ssd
                reinf = lLoad.reinft

        End Select
    End Sub
    ''' <summary>
    ''' Factors each ALL and ALR row by its type letter. "S" and "D" rows take gamG × c2, and "L"
    ''' rows take gamQ × c1 × factor. For example, under lc2 with xi = 0.85 and gamg = 1.35, an "S"
    ''' row of 4 becomes 4.59. Occupancy deflection zeroes S/D rows, services deflection zeroes L
    ''' rows, and fire scales only L rows by psi1.
    ''' </summary>
    Public Sub getFactoredLoadEC_Additional(ByVal load_case As en_load_combination _
                                  , ByRef loc_ALL() As Single _
                                  , ByRef loc_ALR() As Single)

        Dim c1 As Single 'psi0
        Dim c2 As Single 'xi
        Dim factor As Single
        Dim gamG As Double
        Dim gamQ As Double
        Dim line_factor As Single
        Dim i As Integer

        ' factor, gamG and gamQ are set once before the loops. The serviceability and fire cases
        ' overwrite them inside, while lc1 and lc2 keep the Europsf values. load_case is fixed, so
        ' every pass sets the same values.
        factor = 1

        gamG = Europsf.gamg
        gamQ = Europsf.gamq

        'these arrays hold the factored line loads
        For i = 1 To loc_ALL.Length - 1
            Select Case load_case
                Case en_load_combination.EC_lc1
                    c1 = Europsf.psi0
                    c2 = 1
                Case en_load_combination.EC_lc2
                    c1 = 1
                    c2 = Europsf.xi
                Case en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                     en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                     en_load_combination.sls_deflection_dynamic
                    c1 = 1
                    c2 = 1
                    gamG = 1
                    gamQ = 1
                    If (load_case = en_load_combination.sls_deflection_imposed_occupancy_partitions) Then gamG = 0
                    If (load_case = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes) Then gamQ = 0
                Case en_load_combination.fire
                    factor = Europsf.psi1
                    c2 = 1
                    c1 = 1
                    gamG = 1
                    gamQ = 1
            End Select

            ' A letter other than S, D or L keeps line_factor from the previous row. That is 0 for
            ' the very first row, since the local starts at zero.
            Select Case lLoad.ALLt(i)
                Case "S"
                    line_factor = gamG * c2
                Case "D"
                    line_factor = gamG * c2
                Case "L"
                    line_factor = gamQ * c1 * factor
            End Select

            loc_ALL(i) = lLoad.all(i, 1) * line_factor
        Next

        ' The ALR loop applies the same rules, and line_factor carries over from the last ALL row.
        For i = 1 To loc_ALR.Length - 1
            Select Case load_case
                Case en_load_combination.EC_lc1
                    c1 = Europsf.psi0
                    c2 = 1
                Case en_load_combination.EC_lc2
                    c1 = 1
                    c2 = Europsf.xi
                Case en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                        en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                        en_load_combination.sls_deflection_dynamic
                    c1 = 1
                    c2 = 1
                    gamG = 1
                    gamQ = 1
                    If load_case = en_load_combination.sls_deflection_imposed_occupancy_partitions Then gamG = 0
                    If load_case = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Then gamQ = 0
                Case en_load_combination.fire
                    factor = Europsf.psi1
                    c2 = 1
                    c1 = 1
                    gamG = 1
                    gamQ = 1
            End Select

            Select Case lLoad.ALRt(i)
                Case "S"
                    line_factor = gamG * c2
                Case "D"
                    line_factor = gamG * c2
                Case "L"
                    line_factor = gamQ * c1 * factor
            End Select

            ' ALR values are divided by their width over 1000. For example, column 1 = 6 and
            ' column 2 = 300 give 20 × line_factor.
            loc_ALR(i) = lLoad.ALR(i, 1) / (lLoad.ALR(i, 2) / 1000) * line_factor
        Next

    End Sub
    ''' <summary>
    ''' Computes deflection, the ponding decision, factored forces and envelopes for one span, two
    ''' spans or three or more. Loads, stiffnesses, FvRd and Mr are rescaled on entry, and forces
    ''' divided back by 1000 on exit. A first unfactored pass gives the deflection, and an optional
    ''' second pass adds ponding. Factored runs then use the simple-beam equations or seven
    ''' patch-load arrangements. Outputs not written on a given path keep the caller's values.
    ''' </summary>
    Public Sub calcCSForces_EC(ByVal SPAN_1 As Double _
                              , ByVal SPAN_2 As Double _
                              , ByVal SPAN_3 As Double _
                              , ByVal leff As Double _
                              , ByVal EIsag As Double _
                              , ByVal EIhog_noshear As Double _
                              , ByVal FvRd As Double _
                              , ByVal rho_concrete As Double _
                              , ByVal Mr As Double _
                              , ByVal EIhog_k As Double _
                              , ByVal EIhog_m As Double _
                              , ByVal gamma_G As Double _
                              , ByVal gamma_Q As Double _
                              , ByVal Gk1a_sup As Double _
                              , ByVal Qk1a As Double _
                              , ByVal Qk1b As Double _
                              , ByVal Qk1c As Double _
                              , ByVal Qk1d As Double _
                              , ByVal nospans As Integer _
                              , ByVal deck_prop As Integer _
                              , ByVal deck_em As Double _
                              , ByVal deck_ix As Double _
                              , ByRef Map As Double _
                              , ByRef RLP As Double _
                              , ByRef xmP As Double _
                              , ByRef ManW As Double _
                              , ByRef Mapn As Double _
                              , ByRef RLM As Double _
                              , ByRef VaW As Double _
                              , ByRef VaMW As Double _
                              , ByRef VaWMaxReac As Double _
                              , ByRef ManWMaxReac As Double _
                              , ByRef VaMWMaxReac As Double _
                              , ByRef VaMMaxOverallShear As Double _
                              , ByRef VAMWMaxIntermShear As Double _
                              , ByRef ManWMaxIntermShear As Double _
                              , ByRef ManSLS As Double _
                              , ByRef VaSLSMaxHog As Double _
                              , ByRef VaSLS As Double _
                              , ByRef ManSLSMaxReac As Double _
                              , ByRef RcUP As Double _
                              , ByRef defC_excl As Double _
                              , ByRef defC As Double _
                              , ByRef load_concrete_incl_ponding As Double _
                              , ByRef load_ponding_component As Double _
                              , ByRef FAIL As Boolean _
                              , ByRef fail_reason As String _
                              , ByRef isPondingApplied As Boolean _
                              , ByRef pd_max As Double _
                              , ByVal version As curVersion_index _
                              , ByRef Rmax As Double)

        ' Cleared first, so the caller's flag reports only whether this call added ponding.
        isPondingApplied = False

        ' SPAN_3 is always replaced by SPAN_1, and SPAN_2 too when nospans is 3 or more. Only
        ' SPAN_1, and SPAN_2 for two spans, take effect from the caller.
        SPAN_3 = SPAN_1
        If nospans >= 3 Then
            SPAN_2 = SPAN_1
        End If

        ' The inputs are rescaled for the beam solvers. For example, FvRd = 0.05 becomes 50, and
        ' EI values are divided by 10⁶.
        Mr = Mr * 1000
        EIsag = EIsag / 1000 ^ 2
        EIhog_noshear = EIhog_noshear / 1000 ^ 2
        Gk1a_sup = Gk1a_sup * 1000
        Qk1a = Qk1a * 1000
        Qk1b = Qk1b * 1000
        Qk1c = Qk1c * 1000
        Qk1d = Qk1d * 1000
        FvRd = FvRd * 1000

        ' This IEM instance serves the deflection passes and the RcUP run. Each arrangement run
        ' builds its own instance.
        Dim IEM As New lorvaraANZSSupportCalcs.lorvara_IEM_method
        Dim SBEM As New lorvaraANZSSupportCalcs.lorvara_cls_SimpleBeamEquations
        Dim dh As New lorvaraANZSSupportCalcs.lorvara_cls_utils

        ' All patch quantities start at zero, so both deflection passes run with no patch load.
        Dim span1loadULS, span2loadULS, span3loadULS, patchloadULS, span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend As Double
        span1loadULS = 0
        span2loadULS = 0
        span3loadULS = 0
        patchloadULS = 0
        span1loadSLS = 0
        span2loadSLS = 0
        span3loadSLS = 0
        patchloadSLS = 0
        patchloadstart = 0
        patchloadend = 0
        Dim patchstart As Double() = Nothing
        Dim patchend As Double() = Nothing
        Dim cent_load_eff As Double() = Nothing

        Dim use3SpanEqations As Boolean
        Dim Mperm, Mvar, Mchar, stress_resultant_left_support, stress_resultant_right_support, temp_Vr_Ext_G_nW As Double
        ' loc_pdlim = 100 goes to RedistributeBM through every arrangement run.
        Dim loc_pdlim As Single = 100
        ' Only unequal double spans set this flag, and it only enables the extra RcUP run at the
        ' end.
        If nospans = 2 And Math.Abs(SPAN_1 - SPAN_2) > 0.01 Then
            use3SpanEqations = True
        Else
            use3SpanEqations = False
        End If

        Select Case nospans
            ' The simple span uses load factors of 1, so defC is the characteristic deflection,
            ' multiplied by 1000.
            Case 1
                Call SBEM.calcForces_brimelix_unpropped_simply_supported_span(leff _
                                            , nospans _
                                            , deck_em * 1000 ^ 3 _
                                            , deck_ix / 1000 ^ 4 _
                                            , 1 _
                                            , 1 _
                                            , Gk1a_sup _
                                            , Qk1a _
                                            , Qk1b _
                                            , Qk1c _
                                            , Qk1d _
                                            , Mperm _
                                            , Mvar _
                                            , Mchar _
                                            , stress_resultant_left_support _
                                            , stress_resultant_right_support _
                                            , temp_Vr_Ext_G_nW _
                                            , defC)

                defC = defC * 1000
            ' Two spans run through IEM.main with a zero-length, unloaded first slot. SPAN_1 and
            ' SPAN_2 go in the other two slots, each carrying Gk1a_sup + Qk1c.
            Case 2

                IEM.EIhog_k = EIhog_k
                IEM.EIhog_m = EIhog_m
                IEM.EIhog_noshear = EIhog_noshear
                IEM.EIsag = EIsag
                IEM.FvRd = FvRd

                Dim area_span2_load As Double = Gk1a_sup + Qk1c
                Call IEM.main(0, SPAN_1, SPAN_2 _
                                       , 0, area_span2_load, area_span2_load _
                                       , patchloadSLS, patchloadstart, patchloadend _
                                       , patchstart, patchend, cent_load_eff)

                ' The deflection is the magnitude of the smallest value in the first output array,
                ' times 1000. For example, −0.012 gives 12.
                defC = System.Math.Abs(dh.get_minimum_of_array(patchstart))
                defC = defC * 1000

            ' Three or more spans load all three slots equally, with SPAN_2 and SPAN_3 already
            ' equal to SPAN_1.
            Case Else

                IEM.EIhog_k = EIhog_k
                IEM.EIhog_m = EIhog_m
                IEM.EIhog_noshear = EIhog_noshear
                IEM.EIsag = EIsag
                IEM.FvRd = FvRd

                Dim area_span2_load As Double = Gk1a_sup + Qk1c
                'interior load case
                Call IEM.main(SPAN_1, SPAN_2, SPAN_3 _
                                       , area_span2_load, area_span2_load, area_span2_load _
                                       , patchloadSLS, patchloadstart, patchloadend _
                                       , patchstart, patchend, cent_load_eff)

                defC = System.Math.Abs(dh.get_minimum_of_array(patchstart))
                defC = defC * 1000

        End Select

        ' defC_excl keeps the pre-ponding deflection even when the ponding pass later changes
        ' defC.
        defC_excl = defC
        Dim pd As Single

        Dim case1, case2 As Boolean
        case1 = False
        ' The first test compares the deflection with the slab depth, and the second compares it
        ' with the span-ratio and absolute limits held on lLoad.
        If (defC / Slab.h < 0.1) Then
            case1 = True
        Else
            case1 = False
        End If

        case2 = False
        If (defC < Math.Min((leff * 1000 / lLoad.cdLnP), lLoad.cdLAnP)) Then
            case2 = True
        Else
            case2 = False
        End If

        'recalculate the deflection adding ponding effects
        If ((case1 = False) Or (case1 = True And case2 = False) Or version = curVersion_index.BriveZa) Then

            ' This branch runs unless the first-pass deflection is both under a tenth of Slab.h
            ' and under the smaller of leff*1000/cdLnP and cdLAnP. The BriveZa version always
            ' enters it. Example: h = 120 and defC = 10 give 0.083, so case1 holds; with leff =
            ' 3.0, cdLnP = 180 and cdLAnP = 20 the limit is 16.7 and case2 holds, so no ponding is
            ' added.
            Call calcLoads_ponding(rho_concrete, defC, Qk1c / 1000, load_concrete_incl_ponding, load_ponding_component)

            'Update super imposed load, adding the ponding effect
            Qk1c = load_concrete_incl_ponding * 1000
            ' Qk1c now includes ponding and is never reset. The second deflection pass and every
            ' factored run below therefore carry the ponding load.
            isPondingApplied = True

            'Second run to obtain the SLS deflection
            Select Case nospans
                ' The second pass repeats the first with the larger Qk1c. For two or more spans,
                ' IEM's stiffness properties are still those set in the first pass.
                Case 1
                    Call SBEM.calcForces_brimelix_unpropped_simply_supported_span(leff _
                                                , nospans _
                                                , deck_em * 1000 ^ 3 _
                                                , deck_ix / 1000 ^ 4 _
                                                , 1 _
                                                , 1 _
                                                , Gk1a_sup _
                                                , Qk1a _
                                                , Qk1b _
                                                , Qk1c _
                                                , Qk1d _
                                                , Mperm _
                                                , Mvar _
                                                , Mchar _
                                                , stress_resultant_left_support _
                                                , stress_resultant_right_support _
                                                , temp_Vr_Ext_G_nW _
                                                , defC)

                    defC = defC * 1000
                Case 2

                    Dim area_span2_load As Double = Gk1a_sup + Qk1c
                    Call IEM.main(0, SPAN_1, SPAN_2 _
                                      , 0, area_span2_load, area_span2_load _
                                      , patchloadULS, patchloadstart, patchloadend _
                                      , patchstart, patchend, cent_load_eff)

                    defC = System.Math.Abs(dh.get_minimum_of_array(patchstart))
                    defC = defC * 1000

                Case Else

                    Dim area_span2_load As Double = Gk1a_sup + Qk1c
                    'interior loading area
                    Call IEM.main(SPAN_1, SPAN_2, SPAN_3 _
                                             , area_span2_load, area_span2_load, area_span2_load _
                                             , patchloadULS, patchloadstart, patchloadend _
                                             , patchstart, patchend, cent_load_eff)

                    defC = System.Math.Abs(dh.get_minimum_of_array(patchstart))
                    defC = defC * 1000

            End Select

        End If

        Dim defC_factored As Double
        Dim ufs As Double()

        ' For a simple span, Map is the largest of Mperm, Mvar and Mchar, and RLP the largest of
        ' the two support resultants and temp_Vr_Ext_G_nW, both divided by 1000. No other force
        ' output is written on this path.
        If nospans = 1 Then

            Call SBEM.calcForces_brimelix_unpropped_simply_supported_span(leff _
                                                                        , nospans _
                                                                        , deck_em * 1000 ^ 3 _
                                                                        , deck_ix / 1000 ^ 4 _
                                                                        , gamma_G _
                                                                        , gamma_Q _
                                                                        , Gk1a_sup _
                                                                        , Qk1a _
                                                                        , Qk1b _
                                                                        , Qk1c _
                                                                        , Qk1d _
                                                                        , Mperm _
                                                                        , Mvar _
                                                                        , Mchar _
                                                                        , stress_resultant_left_support _
                                                                        , stress_resultant_right_support _
                                                                        , temp_Vr_Ext_G_nW _
                                                                        , defC_factored)


            Map = Math.Max(Math.Max(Mperm, Mvar), Mchar) / 1000
            RLP = Math.Max(Math.Max(stress_resultant_left_support, stress_resultant_right_support), temp_Vr_Ext_G_nW) / 1000
        ElseIf nospans >= 2 Then

            Dim Map1, Man1, VaM1, Va1, Ra1, xmP1idx, xmP1, ManW1, VaW1, RaW1, VaMW1, ManSLS1, VaSLS1 As Double
            Dim Map2, Man2, VaM2, Va2, Ra2, xmP2idx, xmP2, ManW2, VaW2, RaW2, VaMW2, ManSLS2, VaSLS2 As Double
            Dim Map3, Man3, VaM3, Va3, Ra3, xmP3idx, xmP3, ManW3, VaW3, RaW3, VaMW3, ManSLS3, VaSLS3 As Double
            Dim Map4, Man4, VaM4, Va4, Ra4, xmP4idx, xmP4, ManW4, VaW4, RaW4, VaMW4, ManSLS4, VaSLS4 As Double
            Dim Map5, Man5, VaM5, Va5, Ra5, xmP5idx, xmP5, ManW5, VaW5, RaW5, VaMW5, ManSLS5, VaSLS5 As Double
            Dim Map6, Man6, VaM6, Va6, Ra6, xmP6idx, xmP6, ManW6, VaW6, RaW6, VaMW6, ManSLS6, VaSLS6 As Double
            Dim Map7, Man7, VaM7, Va7, Ra7, xmP7idx, xmP7, ManW7, VaW7, RaW7, VaMW7, ManSLS7, VaSLS7 As Double

            ' Seven slots hold the pd from each arrangement run.
            ReDim ufs(6)

            ' STEP 1: patch load at mid span of the first span
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span2loadULS = gamma_G * Gk1a_sup
            span3loadULS = gamma_G * Gk1a_sup
            patchloadULS = gamma_Q * Qk1a
            span1loadSLS = Gk1a_sup + Qk1b + Qk1c
            span2loadSLS = Gk1a_sup
            span3loadSLS = Gk1a_sup
            patchloadSLS = Qk1a
            ' The patch is 3 wide and centred at midspan when SPAN_1 > 3, so 4.0 gives 0.5 to 3.5.
            ' Otherwise it covers the whole first span, so 2.5 gives 0 to 2.5.
            If SPAN_1 > 3 Then
                patchloadstart = SPAN_1 * 0.5 - 1.5
                patchloadend = SPAN_1 * 0.5 + 1.5
            Else
                patchloadstart = 0
                patchloadend = SPAN_1
            End If

            ' Two spans use the double-span routine. Otherwise the triple-span routine runs with
            ' all three spans equal to SPAN_1.
            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map1, Man1, VaM1, Va1, Ra1, xmP1idx, xmP1, ManW1, VaW1, RaW1, VaMW1, ManSLS1, VaSLS1, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                     , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                     , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map1, Man1, VaM1, Va1, Ra1, xmP1idx, xmP1, ManW1, VaW1, RaW1, VaMW1, ManSLS1, VaSLS1, version)
            End If
            ufs(0) = pd

            ' STEP 2: patch load over 3 m next to the first intermediate support
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span2loadULS = gamma_G * Gk1a_sup
            span3loadULS = gamma_G * Gk1a_sup
            patchloadULS = gamma_Q * Qk1a
            span1loadSLS = Gk1a_sup + Qk1b + Qk1c
            span2loadSLS = Gk1a_sup
            span3loadSLS = Gk1a_sup
            patchloadSLS = Qk1a
            ' Step 2 places the patch on the last 3 of the first span, so 4.0 gives 1.0 to 4.0. A
            ' span of 3 or less is covered whole.
            If SPAN_1 > 3 Then
                patchloadstart = SPAN_1 - 3
                patchloadend = SPAN_1
            Else
                patchloadstart = 0
                patchloadend = SPAN_1
            End If

            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                     , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                     , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map2, Man2, VaM2, Va2, Ra2, xmP2idx, xmP2, ManW2, VaW2, RaW2, VaMW2, ManSLS2, VaSLS2, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                    , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map2, Man2, VaM2, Va2, Ra2, xmP2idx, xmP2, ManW2, VaW2, RaW2, VaMW2, ManSLS2, VaSLS2, version)
            End If
            ufs(1) = pd


            ' STEP 3: patch load over the first 3 m of the first span
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span2loadULS = gamma_G * Gk1a_sup
            span3loadULS = gamma_G * Gk1a_sup
            patchloadULS = gamma_Q * Qk1a
            span1loadSLS = Gk1a_sup + Qk1b + Qk1c
            span2loadSLS = Gk1a_sup
            span3loadSLS = Gk1a_sup
            patchloadSLS = Qk1a
            ' Step 3 places the patch on the first 3 of the span, or on the whole span when it is
            ' 3 or shorter.
            If SPAN_1 > 3 Then
                patchloadstart = 0
                patchloadend = 3
            Else
                patchloadstart = 0
                patchloadend = SPAN_1
            End If

            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map3, Man3, VaM3, Va3, Ra3, xmP3idx, xmP3, ManW3, VaW3, RaW3, VaMW3, ManSLS3, VaSLS3, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                    , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map3, Man3, VaM3, Va3, Ra3, xmP3idx, xmP3, ManW3, VaW3, RaW3, VaMW3, ManSLS3, VaSLS3, version)
            End If
            ufs(2) = pd


            ' imposed load Qk1d on all spans
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * Qk1d
            span2loadULS = gamma_G * Gk1a_sup + gamma_Q * Qk1d
            span3loadULS = gamma_G * Gk1a_sup + gamma_Q * Qk1d
            span1loadSLS = Gk1a_sup + Qk1d
            span2loadSLS = Gk1a_sup + Qk1d
            span3loadSLS = Gk1a_sup + Qk1d
            ' These two runs change only the span loads. patchloadULS, patchloadSLS and the patch
            ' position keep the values from step 3, so that patch is still applied.
            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map6, Man6, VaM6, Va6, Ra6, xmP6idx, xmP6, ManW6, VaW6, RaW6, VaMW6, ManSLS6, VaSLS6, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                     , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                     , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map6, Man6, VaM6, Va6, Ra6, xmP6idx, xmP6, ManW6, VaW6, RaW6, VaMW6, ManSLS6, VaSLS6, version)
            End If
            ufs(5) = pd

            ' imposed load Qk1d on the first span only
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * Qk1d
            ' The Qk1d load stays on the first span only, and the other spans carry factored
            ' permanent load alone.
            span2loadULS = gamma_G * Gk1a_sup
            span3loadULS = gamma_G * Gk1a_sup
            span1loadSLS = Gk1a_sup + Qk1d
            span2loadSLS = Gk1a_sup
            span3loadSLS = Gk1a_sup

            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map7, Man7, VaM7, Va7, Ra7, xmP7idx, xmP7, ManW7, VaW7, RaW7, VaMW7, ManSLS7, VaSLS7, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                     , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                     , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map7, Man7, VaM7, Va7, Ra7, xmP7idx, xmP7, ManW7, VaW7, RaW7, VaMW7, ManSLS7, VaSLS7, version)
            End If

            ufs(6) = pd

            ' STEP 4: patch load over 1.5 m either side of the first intermediate support
            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span2loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span3loadULS = gamma_G * Gk1a_sup
            patchloadULS = gamma_Q * Qk1a
            span1loadSLS = Gk1a_sup + Qk1b + Qk1c
            span2loadSLS = Gk1a_sup + Qk1b + Qk1c
            span3loadSLS = Gk1a_sup
            patchloadSLS = Qk1a
            ' The patch covers 1.5 either side of the first interior support, cut off at the span
            ' ends. SPAN_1 = 4.0 and SPAN_2 = 1.2 give 2.5 to 5.2. SPAN_1 = 1.5 with SPAN_2 ≥ 1.5
            ' takes the first branch, giving 0 to 3.0.
            If SPAN_1 >= 1.5 And SPAN_2 >= 1.5 Then
                patchloadstart = SPAN_1 - 1.5
                patchloadend = SPAN_1 + 1.5

            ElseIf SPAN_1 <= 1.5 And SPAN_2 >= 1.5 Then
                patchloadstart = 0
                patchloadend = SPAN_1 + 1.5
            ElseIf SPAN_1 >= 1.5 And SPAN_2 <= 1.5 Then
                patchloadstart = SPAN_1 - 1.5
                patchloadend = SPAN_1 + SPAN_2
            ElseIf SPAN_1 < 1.5 And SPAN_2 < 1.5 Then
                patchloadstart = 0
                patchloadend = SPAN_1 + SPAN_2
            End If

            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map4, Man4, VaM4, Va4, Ra4, xmP4idx, xmP4, ManW4, VaW4, RaW4, VaMW4, ManSLS4, VaSLS4, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                     , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                     , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                     , Map4, Man4, VaM4, Va4, Ra4, xmP4idx, xmP4, ManW4, VaW4, RaW4, VaMW4, ManSLS4, VaSLS4, version)
            End If
            ufs(3) = pd

            ' STEP 5: both spans loaded, patch load at mid span of the first span

            span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span2loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
            span3loadULS = gamma_G * Gk1a_sup
            patchloadULS = gamma_Q * Qk1a
            span1loadSLS = Gk1a_sup + Qk1b + Qk1c
            span2loadSLS = Gk1a_sup + Qk1b + Qk1c
            span3loadSLS = Gk1a_sup
            patchloadSLS = Qk1a
            ' Step 5 uses the same patch as step 1, but the second span also carries the imposed
            ' loads.
            If SPAN_1 > 3 Then
                patchloadstart = SPAN_1 * 0.5 - 1.5
                patchloadend = SPAN_1 * 0.5 + 1.5
            Else
                patchloadstart = 0
                patchloadend = SPAN_1
            End If

            If nospans = 2 Then
                Call IEM_double_span(SPAN_1, SPAN_2, span1loadULS, span2loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd, EIhog_k, EIhog_m _
                                    , EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map5, Man5, VaM5, Va5, Ra5, xmP5idx, xmP5, ManW5, VaW5, RaW5, VaMW5, ManSLS5, VaSLS5, version)
            Else
                Call IEM_triple_span(SPAN_1, SPAN_2, SPAN_3, span1loadULS, span2loadULS, span3loadULS, patchloadULS _
                                    , span1loadSLS, span2loadSLS, span3loadSLS, patchloadSLS, patchloadstart, patchloadend, loc_pdlim, pd _
                                    , EIhog_k, EIhog_m, EIhog_noshear, EIsag, FvRd, deck_prop, leff, Mr _
                                    , Map5, Man5, VaM5, Va5, Ra5, xmP5idx, xmP5, ManW5, VaW5, RaW5, VaMW5, ManSLS5, VaSLS5, version)
            End If
            ufs(4) = pd

            Array.Sort(ufs)
            ' After the ascending sort of the seven pd values, the last index is the largest. The
            ' envelope call below takes the arrangements in the order 1, 2, 6, 3, 4, 5. Its slot 3
            ' is the run with Qk1d on all spans, and slots 4 to 6 are steps 3 to 5. The run with
            ' Qk1d on the first span only (Map7 and the rest) adds only its pd to ufs; its forces
            ' are not enveloped.
            pd_max = ufs(ufs.Length - 1)

            'envelope of the forces of all load arrangements
            Call IEM_evaluate_envelope_forces(Map1, Man1, ManW1, Va1, VaM1, VaW1, Ra1, xmP1, RaW1, VaMW1, ManSLS1, VaSLS1 _
                                        , Map2, Man2, ManW2, Va2, VaM2, VaW2, Ra2, xmP2, RaW2, VaMW2, ManSLS2, VaSLS2 _
                                        , Map6, Man6, ManW6, Va6, VaM6, VaW6, Ra6, xmP6, RaW6, VaMW6, ManSLS6, VaSLS6 _
                                        , Map3, Man3, ManW3, Va3, VaM3, VaW3, Ra3, xmP3, RaW3, VaMW3, ManSLS3, VaSLS3 _
                                        , Map4, Man4, ManW4, Va4, VaM4, VaW4, Ra4, xmP4, RaW4, VaMW4, ManSLS4, VaSLS4 _
                                        , Map5, Man5, ManW5, Va5, VaM5, VaW5, Ra5, xmP5, RaW5, VaMW5, ManSLS5, VaSLS5 _
                                        , Map, RLP, xmP, ManW, Mapn, RLM, VaW, VaMW, VaWMaxReac, ManWMaxReac, VaMWMaxReac, VaMMaxOverallShear, VAMWMaxIntermShear _
                                        , ManWMaxIntermShear, ManSLS, VaSLSMaxHog, VaSLS, ManSLSMaxReac, Rmax)

            'present the results as positive values
            Map = Math.Abs(Map) / 1000
            ' Like Map above it, each envelope result is made positive and divided by 1000. For
            ' example, −12500 becomes 12.5.
            RLP = Math.Abs(RLP) / 1000
            ManW = Math.Abs(ManW) / 1000
            Mapn = Math.Abs(Mapn) / 1000
            RLM = Math.Abs(RLM) / 1000
            VaW = Math.Abs(VaW) / 1000
            VaMW = Math.Abs(VaMW) / 1000

            VaWMaxReac = Math.Abs(VaWMaxReac) / 1000
            ManWMaxReac = Math.Abs(ManWMaxReac) / 1000
            VaMWMaxReac = Math.Abs(VaMWMaxReac) / 1000

            VaMMaxOverallShear = Math.Abs(VaMMaxOverallShear) / 1000
            VAMWMaxIntermShear = Math.Abs(VAMWMaxIntermShear) / 1000
            ManWMaxIntermShear = Math.Abs(ManWMaxIntermShear) / 1000
            ManSLS = Math.Abs(ManSLS) / 1000
            VaSLSMaxHog = Math.Abs(VaSLSMaxHog) / 1000
            VaSLS = Math.Abs(VaSLS) / 1000
            ManSLSMaxReac = Math.Abs(ManSLSMaxReac) / 1000
            Rmax = Math.Abs(Rmax / 1000)


            ' Unequal double spans get one more ULS run. The first span is factored and
            ' patch-loaded, and the second carries unfactored Gk1a_sup only. This gives the
            ' reaction stored as RcUP.
            If use3SpanEqations Then

                'additional run to find the reaction RcUP
                span1loadULS = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
                span2loadULS = Gk1a_sup
                patchloadULS = gamma_Q * Qk1a

                If SPAN_1 > 3 Then
                    patchloadstart = SPAN_1 * 0.5 - 1.5
                    patchloadend = SPAN_1 * 0.5 + 1.5
                Else
                    patchloadstart = 0
                    patchloadend = SPAN_1
                End If
                Call IEM.main(0, SPAN_1, SPAN_2 _
                                         , 0, span1loadULS, span2loadULS _
                                         , patchloadULS, patchloadstart, patchloadend _
                                         , patchstart, patchend, cent_load_eff)

                ' The reaction is read from the second output array at its second-to-last index.
                ' Only a negative value is kept, so −800 gives −0.8 and any positive value gives
                ' 0.
                Dim last_index As Integer = patchend.Length - 2
                If patchend(last_index) < 0 Then
                    RcUP = patchend(last_index)
                Else
                    RcUP = 0
                End If
                RcUP = RcUP / 1000
            End If


        End If

    End Sub
    ''' <summary>
    ''' Solves one load arrangement on two spans through IEM.main with an empty first slot. It reads
    ''' moments and shears at fixed indices of the output arrays, which must reach index 1001. The
    ''' magnitudes go to RedistributeBM, which returns ManW, VaW, pd, RaW and VaMW. A second,
    ''' unfactored run supplies ManSLS and VaSLS.
    ''' </summary>
    Public Sub IEM_double_span(ByVal SPAN1 As Double _
                             , ByVal SPAN2 As Double _
                             , ByVal span1loadULS As Double _
                             , ByVal span2loadULS As Double _
                             , ByVal patchloadULS As Double _
                             , ByVal span1loadSLS As Double _
                             , ByVal span2loadSLS As Double _
                             , ByVal patchloadSLS As Double _
                             , ByVal patchloadstart As Double _
                             , ByVal patchloadend As Double _
                             , ByVal loc_pdlim As Single _
                             , ByRef pd As Single _
                             , ByVal EIhog_k As Double _
                             , ByVal EIhog_m As Double _
                             , ByVal EIhog_noshear As Double _
                             , ByVal EIsag As Double _
                             , ByVal FvRd As Double _
                             , ByVal deck_prop As Integer _
                             , ByVal leff As Double _
                             , ByVal Mr As Double _
                             , ByRef Map As Double _
                             , ByRef Man As Double _
                             , ByRef VaM As Double _
                             , ByRef Va As Double _
                             , ByRef Ra As Double _
                             , ByRef xmPindx As Integer _
                             , ByRef xmP As Double _
                             , ByRef ManW As Double _
                             , ByRef VaW As Double _
                             , ByRef RaW As Double _
                             , ByRef VaMW As Double _
                             , ByRef ManSLS As Double _
                             , ByRef VaSLS As Double, ByVal version As curVersion_index)

        'Version for doubles

        Dim defx As Double()
        Dim defreactL As Double()
        Dim defreactR As Double()
        Dim IEM As New lorvaraANZSSupportCalcs.lorvara_IEM_method
        Dim dh As New lorvaraANZSSupportCalcs.lorvara_cls_utils

        ' The stiffness properties must be set before main runs, because this instance is new.
        IEM.EIhog_k = EIhog_k
        IEM.EIhog_m = EIhog_m
        IEM.EIhog_noshear = EIhog_noshear
        IEM.EIsag = EIsag
        IEM.FvRd = FvRd


        'ultimate limit state
        Call IEM.main(0, SPAN1, SPAN2 _
                      , 0, span1loadULS, span2loadULS _
                      , patchloadULS, patchloadstart, patchloadend _
                      , defx, defreactL, defreactR)

        'max sagging BM in the left span
        Map = dh.get_minimum_of_array(defreactR, 501, 1000)
        Man = defreactR(1001) 'hogging BM at the interior support
        ' Indices 1000 and 1001 sit either side of the interior support. For example, −20 and 15
        ' give VaM = 20 and Va = 35.
        VaM = Math.Max(Math.Abs(defreactL(1000)), Math.Abs(defreactL(1001))) 'around the interior support
        Va = Math.Abs(defreactL(1000)) + Math.Abs(defreactL(1001))
        Ra = Math.Abs(defreactL(501)) 'shear at the left support

        ' IndexOf searches the whole array and returns the first exact match of Map, so the same
        ' value earlier in the array would be found first. IEM's default property turns that index
        ' into a position.
        xmPindx = Array.IndexOf(defreactR, Map)
        xmP = IEM(xmPindx) 'position of the max sagging BM

        ' Moments and shears go to RedistributeBM as Single magnitudes. Ra is already an absolute
        ' value here.
        Call RedistributeBM(deck_prop, _
                    loc_pdlim, leff, Mr, _
                    CSng(Math.Abs(Map)), CSng(Math.Abs(Man)), CSng(Math.Abs(Va)), CSng(Ra), CSng(VaM), _
                    ManW, VaW, pd, RaW, VaMW)

        'serviceability limit state
        Call IEM.main(0, SPAN1, SPAN2 _
                      , 0, span1loadSLS, span2loadSLS _
                      , patchloadSLS, patchloadstart, patchloadend _
                      , defx, defreactL, defreactR)

        ' The SLS run reuses the same patch position, and only the interior-support moment and
        ' shear sum are read from it.
        ManSLS = defreactR(1001)
        VaSLS = Math.Abs(defreactL(1000)) + Math.Abs(defreactL(1001))

    End Sub
    ''' <summary>
    ''' Solves one load arrangement on three spans in the same way as IEM_double_span. Here the
    ''' sagging window is indices 0 to 501, the interior support is at 500 and 501, and the IEM and
    ''' utility instances come from lorvaraEurocodeSupportCalcs.
    ''' </summary>
    Public Sub IEM_triple_span(ByVal SPAN1 As Double _
                             , ByVal SPAN2 As Double _
                             , ByVal SPAN3 As Double _
                             , ByVal span1loadULS As Double _
                             , ByVal span2loadULS As Double _
                             , ByVal span3loadULS As Double _
                             , ByVal patchloadULS As Double _
                             , ByVal span1loadSLS As Double _
                             , ByVal span2loadSLS As Double _
                             , ByVal span3loadSLS As Double _
                             , ByVal patchloadSLS As Double _
                             , ByVal patchloadstart As Double _
                             , ByVal patchloadend As Double _
                             , ByVal loc_pdlim As Single _
                             , ByRef pd As Single _
                             , ByVal EIhog_k As Double _
                             , ByVal EIhog_m As Double _
                             , ByVal EIhog_noshear As Double _
                             , ByVal EIsag As Double _
                             , ByVal FvRd As Double _
                             , ByVal deck_prop As Integer _
                             , ByVal leff As Double _
                             , ByVal Mr As Double _
                             , ByRef Map As Double _
                             , ByRef Man As Double _
                             , ByRef VaM As Double _
                             , ByRef Va As Double _
                             , ByRef Ra As Double _
                             , ByRef xmPindx As Integer _
                             , ByRef xmP As Double _
                             , ByRef ManW As Double _
                             , ByRef VaW As Double _
                             , ByRef RaW As Double _
                             , ByRef VaMW As Double _
                             , ByRef ManSLS As Double _
                             , ByRef VaSLS As Double, ByVal version As curVersion_index)

        'Version for Triples

        Dim defx As Double()
        Dim defreactL As Double()
        Dim defreactR As Double()
        ' These instances come from a different namespace than the double-span routine's, but the
        ' calls are the same.
        Dim IEM As New lorvaraEurocodeSupportCalcs.lorvara_IEM_method
        Dim dh As New lorvaraEurocodeSupportCalcs.lorvara_cls_utils


        IEM.EIhog_k = EIhog_k
        IEM.EIhog_m = EIhog_m
        IEM.EIhog_noshear = EIhog_noshear
        IEM.EIsag = EIsag
        IEM.FvRd = FvRd


        'ultimate limit state
        Call IEM.main(SPAN1, SPAN2, SPAN3 _
                      , span1loadULS, span2loadULS, span3loadULS _
                      , patchloadULS, patchloadstart, patchloadend _
                      , defx, defreactL, defreactR)

        'max sagging BM in the left span
        Map = dh.get_minimum_of_array(defreactR, 0, 501)
        ' Index 501 is read as the interior-support moment, and indices 500 and 501 give the
        ' shears either side.
        Man = defreactR(501) 'hogging BM at the interior support
        VaM = Math.Max(Math.Abs(defreactL(500)), Math.Abs(defreactL(501))) 'around the interior support
        Va = Math.Abs(defreactL(500)) + Math.Abs(defreactL(501))
        ' Ra keeps its sign here and goes to RedistributeBM signed. The envelope applies Abs only
        ' when it forms VaMMaxOverallShear.
        Ra = defreactL(1) 'shear at the left support

        xmPindx = Array.IndexOf(defreactR, Map)
        xmP = IEM(xmPindx) 'position of the max sagging BM

        Call RedistributeBM(deck_prop, _
                    loc_pdlim, leff, Mr, _
                    CSng(Math.Abs(Map)), CSng(Math.Abs(Man)), CSng(Math.Abs(Va)), CSng(Ra), CSng(VaM), _
                    ManW, VaW, pd, RaW, VaMW)

        'serviceability limit state
        Call IEM.main(SPAN1, SPAN2, SPAN3 _
                      , span1loadSLS, span2loadSLS, span3loadSLS _
                      , patchloadSLS, patchloadstart, patchloadend _
                      , defx, defreactL, defreactR)

        ManSLS = defreactR(501)
        VaSLS = Math.Abs(defreactL(500)) + Math.Abs(defreactL(501))

    End Sub
    ''' <summary>
    ''' Each group picks the governing arrangement for one quantity. MIN6 or MAX6 returns the
    ''' extreme and reports its slot from 1 to 6, and the companion values are then taken from that
    ''' same slot. A reported slot outside 1 to 6 leaves the companions as the caller passed them.
    ''' </summary>
    Public Sub IEM_evaluate_envelope_forces(ByVal Map1 As Double, ByVal Man1 As Double, ByVal ManW1 As Double, ByVal Va1 As Double, ByVal VaM1 As Double, ByVal VaW1 As Double, ByVal Ra1 As Double, ByVal xmP1 As Double, ByVal RaW1 As Double, ByVal VaMW1 As Double, ByVal ManSLS1 As Double, ByVal VaSLS1 As Double, ByVal Map2 As Double, ByVal Man2 As Double, ByVal ManW2 As Double, ByVal Va2 As Double, ByVal VaM2 As Double, ByVal VaW2 As Double, ByVal Ra2 As Double, ByVal xmP2 As Double, ByVal RaW2 As Double, ByVal VaMW2 As Double, ByVal ManSLS2 As Double, ByVal VaSLS2 As Double, ByVal Map3 As Double, ByVal Man3 As Double, ByVal ManW3 As Double, ByVal Va3 As Double, ByVal VaM3 As Double, ByVal VaW3 As Double, ByVal Ra3 As Double, ByVal xmP3 As Double, ByVal RaW3 As Double, ByVal VaMW3 As Double, ByVal ManSLS3 As Double, ByVal VaSLS3 As Double, ByVal Map4 As Double, ByVal Man4 As Double, ByVal ManW4 As Double, ByVal Va4 As Double, ByVal VaM4 As Double, ByVal VaW4 As Double, ByVal Ra4 As Double, ByVal xmP4 As Double, ByVal RaW4 As Double, ByVal VaMW4 As Double, ByVal ManSLS4 As Double, ByVal VaSLS4 As Double, ByVal Map5 As Double, ByVal Man5 As Double, ByVal ManW5 As Double, ByVal Va5 As Double, ByVal VaM5 As Double, ByVal VaW5 As Double, ByVal Ra5 As Double, ByVal xmP5 As Double, ByVal RaW5 As Double, ByVal VaMW5 As Double, ByVal ManSLS5 As Double, ByVal VaSLS5 As Double, ByVal Map6 As Double, ByVal Man6 As Double, ByVal ManW6 As Double, ByVal Va6 As Double, ByVal VaM6 As Double, ByVal VaW6 As Double, ByVal Ra6 As Double, ByVal xmP6 As Double, ByVal RaW6 As Double, ByVal VaMW6 As Double, ByVal ManSLS6 As Double, ByVal VaSLS6 As Double, ByRef Map As Double, ByRef RLP As Double, ByRef xmP As Double, ByRef ManW As Double, ByRef Mapn As Double, ByRef RLM As Double, ByRef VaW As Double, ByRef VaMW As Double, ByRef VaWMaxReac As Double, ByRef ManWMaxReac As Double, ByRef VaMWMaxReac As Double, ByRef VaMMaxOverallShear As Double, ByRef VAMWMaxIntermShear As Double, ByRef ManWMaxIntermShear As Double, ByRef ManSLS As Double, ByRef VaSLSMaxHog As Double, ByRef VaSLS As Double, ByRef ManSLSMaxReac As Double, ByRef Rmax As Double)

        Dim dh As New lorvaraANZSSupportCalcs.lorvara_cls_utils
        Dim envelope_result_location As Integer

        ' The smallest sagging moment governs, and RLP and xmP come from the same arrangement.
        Map = dh.MIN6(envelope_result_location, Map1, Map2, Map3, Map4, Map5, Map6)
        Select Case envelope_result_location
            Case 1
                RLP = Ra1
                xmP = xmP1
            Case 2
                RLP = Ra2
                xmP = xmP2
            Case 3
                RLP = Ra3
                xmP = xmP3
            Case 4
                RLP = Ra4
                xmP = xmP4
            Case 5
                RLP = Ra5
                xmP = xmP5
            Case 6
                RLP = Ra6
                xmP = xmP6
        End Select

        ' Rmax is the largest Ra, taken with its sign. The slot this call reports is overwritten
        ' by the next call.
        Rmax = dh.MAX6(envelope_result_location, Ra1, Ra2, Ra3, Ra4, Ra5, Ra6)

        ' The largest redistributed hogging moment governs. Mapn, RLM, VaW and VaMW are that
        ' arrangement's sagging moment, reaction and shears.
        ManW = dh.MAX6(envelope_result_location, ManW1, ManW2, ManW3, ManW4, ManW5, ManW6)
        Select Case envelope_result_location
            Case 1
                Mapn = Map1
                RLM = RaW1
                VaW = VaW1
                VaMW = VaMW1
            Case 2
                Mapn = Map2
                RLM = RaW2
                VaW = VaW2
                VaMW = VaMW2
            Case 3
                Mapn = Map3
                RLM = RaW3
                VaW = VaW3
                VaMW = VaMW3
            Case 4
                Mapn = Map4
                RLM = RaW4
                VaW = VaW4
                VaMW = VaMW4
            Case 5
                Mapn = Map5
                RLM = RaW5
                VaW = VaW5
                VaMW = VaMW5
            Case 6
                Mapn = Map6
                RLM = RaW6
                VaW = VaW6
                VaMW = VaMW6
        End Select

        ' The largest VaW selects the arrangement whose ManW and VaMW are reported with it.
        VaWMaxReac = dh.MAX6(envelope_result_location, VaW1, VaW2, VaW3, VaW4, VaW5, VaW6)
        Select Case envelope_result_location
            Case 1
                ManWMaxReac = ManW1
                VaMWMaxReac = VaMW1
            Case 2
                ManWMaxReac = ManW2
                VaMWMaxReac = VaMW2
            Case 3
                ManWMaxReac = ManW3
                VaMWMaxReac = VaMW3
            Case 4
                ManWMaxReac = ManW4
                VaMWMaxReac = VaMW4
            Case 5
                ManWMaxReac = ManW5
                VaMWMaxReac = VaMW5
            Case 6
                ManWMaxReac = ManW6
                VaMWMaxReac = VaMW6
        End Select


        ' The overall shear is the larger of the biggest VaM and the biggest |Ra|. For example, 30
        ' and 34 give 34.
        VaMMaxOverallShear = dh.MAX6(envelope_result_location, VaM1, VaM2, VaM3, VaM4, VaM5, VaM6)
        VaMMaxOverallShear = Math.Max(VaMMaxOverallShear, dh.MAX6(envelope_result_location, Math.Abs(Ra1), Math.Abs(Ra2), Math.Abs(Ra3), Math.Abs(Ra4), Math.Abs(Ra5), Math.Abs(Ra6)))

        ' MAX5 receives all six values, and ManWMaxIntermShear is taken from whichever slot it
        ' reports.
        VAMWMaxIntermShear = dh.MAX5(envelope_result_location, VaMW1, VaMW2, VaMW3, VaMW4, VaMW5, VaMW6)
        Select Case envelope_result_location
            Case 1
                ManWMaxIntermShear = ManW1
            Case 2
                ManWMaxIntermShear = ManW2
            Case 3
                ManWMaxIntermShear = ManW3
            Case 4
                ManWMaxIntermShear = ManW4
            Case 5
                ManWMaxIntermShear = ManW5
            Case 6
                ManWMaxIntermShear = ManW6
        End Select

        ' The largest SLS hogging moment governs, and VaSLSMaxHog is the SLS shear from that
        ' arrangement.
        ManSLS = dh.MAX6(envelope_result_location, ManSLS1, ManSLS2, ManSLS3, ManSLS4, ManSLS5, ManSLS6)
        Select Case envelope_result_location
            Case 1
                VaSLSMaxHog = VaSLS1
            Case 2
                VaSLSMaxHog = VaSLS2
            Case 3
                VaSLSMaxHog = VaSLS3
            Case 4
                VaSLSMaxHog = VaSLS4
            Case 5
                VaSLSMaxHog = VaSLS5
            Case 6
                VaSLSMaxHog = VaSLS6
        End Select

        ' The largest SLS shear governs, and ManSLSMaxReac is the SLS moment from that
        ' arrangement.
        VaSLS = dh.MAX6(envelope_result_location, VaSLS1, VaSLS2, VaSLS3, VaSLS4, VaSLS5, VaSLS6)
        Select Case envelope_result_location
            Case 1
                ManSLSMaxReac = ManSLS1

            Case 2
                ManSLSMaxReac = ManSLS2
            Case 3
                ManSLSMaxReac = ManSLS3
            Case 4
                ManSLSMaxReac = ManSLS4
            Case 5
                ManSLSMaxReac = ManSLS5
            Case 6
                ManSLSMaxReac = ManSLS6
        End Select

    End Sub

End Module
