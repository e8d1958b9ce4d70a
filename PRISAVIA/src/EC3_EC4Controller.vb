' Runs the Eurocode slab analysis in two stages: a construction stage (conStage 1) that works out
' deck forces, deflections and a ponding allowance, and a normal stage (conStage 2) that analyses
' the finished slab. Analyse_EC drives both stages, reading and writing shared state outside this
' module (Slab, Deck, Bar, lLoad, CS, NS, Fire, SpanType, the SPAN values and the error fields),
' and calls the design checks in a fixed order. For the construction stage, calcCSForces_EC reruns
' a beam solver for five patch-load positions through IEM_double_span or IEM_triple_span and
' merges them in IEM_evaluate_envelope_forces. For the normal stage, runPIMethod builds load
' segments from GetFactoredLoad_UDL_EC and getFactoredLoadEC_Additional and runs the slab object.
' calcPIMdeflection uses runPIMethod for the three serviceability deflection combinations.
Imports PRISAVIA.modGLB
Imports PRISAVIA.lorvaraEurocodeTypes.slab.types
Imports PRISAVIA.lorvaraEurocodeSupportCalcs
Imports PRISAVIA.dorsaRix
Imports PRISAVIA.Aslab_member_check_base

''' <summary>
''' The module declares no fields of its own; every value it reads or writes between calls lives
''' outside it.
''' </summary>
Module EC3_EC4Controller

    ''' <summary>
    ''' Entry point for an analysis run. anCode chooses what runs: "CONS" runs only the construction
    ''' stage, "NORM" only the normal stage, and "ALL" runs both; "INIT" and "ALL" also clear FAIL,
    ''' the stored utilisations and the construction deflections. Any other code runs only the
    ''' common setup. This routine itself sets FAIL to False only for INIT or ALL, and it forces
    ''' FAIL to True at the end whenever lError_Code is set.
    ''' </summary>
    Sub Analyse_EC(ByRef FAIL As Boolean, ByRef anCode As String)
        '''
        ''' analysis for EC3 and EC4
        ''' set conStage before calling
        ''' anCode = INIT, LOAD, MESH, CONS,NORM,STUD,ALL
        '''
        Dim mes1 As Single, mne1 As Single, mev1 As Single, mesv1 As Single, fdyn As Single, LeffCS As Single, thrd As Single
        Dim strx As String = String.Empty
        Dim mes As Single, mel1 As Single, mem As Single, vplrdwc As Single, vrdwc As Single, mv As Single, melv As Single, mev As Single, vrd As Single, _
            mesv As Single, vplrd As Single, mnebar As Single, vax As Single, menebar As Single, slwLoad As Single, fai As Single, susb As Single
        ' The construction stage can force SpanType to single span. In that case the user's value
        ' is saved here, and bSpanTypeChange tells the restore lines to put it back.
        Dim spanTypeSave As spanType_index, bSpanTypeChange As Boolean = False
        ' These fresh result holders are only passed to the construction-stage bending check; the
        ' normal stage uses the rslt_pim holders instead.
        Dim rslt_m As New pim_results_type, rslt_v As New pim_results_type
        Dim Prop As Integer = 0

        strix = String.Empty
        '
        NS.Initialize()
        ' Every call starts by resetting the NS, CS and Fire results. outputReset runs only while
        ' InitFlag is set, and clearing the flag makes it run once.
        CS.Initialize()
        Fire.initialize()
        If InitFlag Then outputReset() : InitFlag = False
        '
        If anCode = "CONS" Then
            ' A construction-only run starts from zero construction deflections, so it does not
            ' carry over values from a previous call.
            CS.def = 0
            CS.def1 = 0
            CS.defSuperPonding = 0
        End If
        '
        Dim fck_ As Double = Slab.fck
        ' Both start as NaN and are filled by getConcreteStrength below; fck_ is passed in from
        ' Slab.fck.
        Dim epsilon_c As Double = Double.NaN
        Dim Ecm As Double = Double.NaN
        Dim et_concrete_type As PRISAVIA.lorvaraEurocodeTypes.slab.types.en_EC_concrete_type
        ' Turns the slab type into the concrete type used for the strength lookup. Any slab type
        ' other than normal or lightweight leaves et_concrete_type at the enum's default value.
        Select Case Slab.type
            Case en_slabType.stNormal
                et_concrete_type = en_EC_concrete_type.NWC
            Case en_slabType.stLightWeigth
                et_concrete_type = en_EC_concrete_type.LWC
        End Select

        Dim ec As New EC_loading_and_material_options
        ' Returns epsilon_c and Ecm for curProject.iNAD, the concrete type and Slab.rhoD.
        ' epsilon_c is copied into Slab.fcu only while fcu is still zero, so a value already set
        ' is kept.
        Call ec.getConcreteStrength(curProject.iNAD, et_concrete_type, Slab.rhoD, _
                                  fck_, epsilon_c, Ecm)
        If Slab.fcu = 0.0! Then Slab.fcu = CSng(epsilon_c)
        ' For example, an Ecm of 33000 is stored as 33.0.
        Slab.Ecm = CSng(Ecm / 1000.0)                       'N/mm2->kN/mm2
        '
        If anCode = "INIT" Or anCode = "ALL" Then FAIL = False : Err.Clear() : ufs.cs = 0 : ufs.ns = 0 : ufs.def = 0 : lLoad.dlcp = 0 : CS.def = 0 : CS.def1 = 0 : CS.defSuperPonding = 0
        '
        Bar.A = 3.1415926 * Bar.Dia ^ 2 / 4
        ' Bar.A comes from the bar diameter, and Apm spreads that area per 1000 using Deck.st. A
        ' 10 diameter bar gives A of about 78.54, and with st 200 this gives Apm of about 392.7.
        Bar.Apm = Bar.A * 1000 / Deck.st
        getMeshDia()
        ' A zero deck modulus is replaced by 210. In this module Deck.Em is treated as kN/mm²,
        ' since it is scaled by 10^9 for Pa and by 10^6 for kN/m².
        If Deck.Em = 0 Then Deck.Em = 210.0!
        '
        If SpanType = spanType_index.stDOUBLEorCONTINUOUS Then
            ' For double or continuous spans the governing SPAN is the longer of SPAN1 and SPAN2;
            ' any other span type uses SPAN1 alone.
            SPAN = Math.Max(SPAN1, SPAN2)
        Else
            SPAN = SPAN1
        End If

        If anCode = "CONS" Or anCode = "ALL" Then
            ' Construction stage. conStage 1 is passed to calcLoads before the lLoad values below
            ' are read.
            conStage = 1
            If AnOptions.SimplySupportedCS Then                     'check as simply supported for buildability for propped slabs
                ' The single-span override is undone at the error exit inside this block and again
                ' after the block ends.
                spanTypeSave = SpanType : SpanType = spanType_index.stSINGLE
                bSpanTypeChange = True
            End If
            Call calcLoads(conStage, slwLoad)
            Call MinimumMesh(FAIL, "")
            ' Prop is the span count given to the force and check routines: (props + 1) times the
            ' numeric value of SpanType. With one prop and a span type valued 1, Prop is 2.
            Prop = (Deck.Prop + 1) * SpanType
            '***
            Dim bRedoLeff As Boolean = False
            Dim defLeffComdeck As String = String.Empty
            Dim MaxLeffComdeck As Double = Double.NaN
            ' calcCSLeff returns LeffCS, stored as Deck.clearSpan, and MaxLeffComdeck, stored as
            ' Deck.Leff and also passed as leff to calcCSForces_EC. The span selection below reads
            ' Deck.Leff, so this call must come first.
            Call calcCSLeff(SpanType, Deck.bearingW, Deck.h, SPAN, _
                            Deck.Prop, SupWidth, _
                            propWidth, Prop, _
                            LeffCS, MaxLeffComdeck)
            Deck.clearSpan = LeffCS
            Deck.Leff = MaxLeffComdeck
            '***
            Dim lddr As Double, ldcr As Double, loadsw As Double, slw As Double
            Dim EIsag As Double, EIhog As Double
            Dim FvRd As Double, VbRd As Double, ufShear As Double
            ' lddr is deck plus reinforcement load, ldcr and loadsw both take lLoad.ilc, and slw
            ' takes lLoad.dlcW. calcCSForces_EC receives them as Gk1a_sup, Qk1a, Qk1b and Qk1c.
            lddr = lLoad.dld + lLoad.reinft
            ldcr = lLoad.ilc : loadsw = lLoad.ilc : slw = lLoad.dlcW

            EIsag = Deck.Ix * Deck.Em * 1000                    'in kN.m2
            ' EIhog falls back to the sagging second moment Deck.Ix when Deck.Ixh is zero, so it
            ' is never zero because of a missing hogging value.
            EIhog = 0 : If Deck.Ixh <> 0 Then EIhog = Deck.Ixh * Deck.Em * 1000 Else EIhog = Deck.Ix * Deck.Em * 1000  'in kN.m2
            ' VbRd is divided by 1000 for Deck.Vr and for FvRd, and calcCSForces_EC multiplies it
            ' back by 1000. ShearResistance_EC takes its VEd from the CS values held at this
            ' point, because the force calculation of this run has not yet filled them.
            Call ShearResistance_EC(Prop, FvRd, VbRd, ufShear) : VbRd = VbRd / 1000 : Deck.Vr = VbRd
            '
            Dim defC_cs As Double = Double.NaN
            ' tSave holds Deck.MrP and is passed as Mr. calcCSForces_EC receives Mr ByVal and
            ' scales its own copy, so Deck.MrP stays unchanged.
            Dim tSave As Double = Deck.MrP
            Dim bRecalcDefExclPonding As Boolean = False, pd_max As Double = 0

            Dim curVer As curVersion_index = curProject.version
            ' Rc receives Rmax, the largest support reaction over the patterns, and is stored as
            ' CS.RaMaxEndReac.
            Dim Rc As Double = 0.0#

            Dim csMap As Double, csRLP As Double, csxmP As Double, csManW As Double, csMapn As Double, csRLM As Double, _
                csVaW As Double, csVaMW As Double, csVaWMaxReac As Double, csManWMaxReac As Double, csVaMWMaxReac As Double, _
                csVaMMaxOverallShear As Double, csVAMWMaxIntermShear As Double, csManWMaxIntermShear As Double, _
                csManSLS As Double, csVaSLSMaxHog As Double, csVaSLS As Double, csManSLSMaxReac As Double, csRcUP As Double
            Dim defCExcl_cs As Double, loadInclPonding As Double, loadPonding As Double

            '---
            If Math.Abs(SPAN1 - SPAN2) > 0.01 And Deck.Prop > 0 And SpanType = spanType_index.stDOUBLEorCONTINUOUS Then FAIL = True : Exit Sub
            Dim bReturnLoad As Boolean = False, tReturnLoadSpan As Single, tReturnLoadLoad As Single
            ' Because propped unequal spans have already stopped above, the return-load layout
            ' applies only to unpropped double spans that differ by more than 0.01.
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then bReturnLoad = True Else bReturnLoad = False
            Dim L1 As Single = 0.0, L2 As Single = 0.0, L3 As Single = 0.0
            If bReturnLoad Then
                SPAN3 = 0.0
                tReturnLoadSpan = Deck.Leff
                ' The second length is the shorter span lengthened by the amount Leff exceeds the
                ' longer span. Spans of 3.0 and 2.5 with Deck.Leff 3.1 give L1 3.1 and L2 2.6.
                tReturnLoadLoad = Math.Min(SPAN1, SPAN2) + (tReturnLoadSpan - Math.Max(SPAN1, SPAN2))
                L1 = tReturnLoadSpan
                L2 = tReturnLoadLoad
            Else
                ' Otherwise every span is Deck.Leff, and Prop sets how many are non-zero: Prop 1
                ' gives one span, Prop 2 two, and any other value three.
                If Prop = 1 Then
                    L1 = Deck.Leff
                    L2 = 0 : L3 = 0
                ElseIf Prop = 2 Then
                    L1 = Deck.Leff : L2 = L1 : L3 = 0
                Else
                    L1 = Deck.Leff : L2 = L1 : L3 = L1
                End If
                '
            End If
            Call calcCSForces_EC(SPAN_1:=L1, _
                                 SPAN_2:=L2, SPAN_3:=L3, _
                                 leff:=MaxLeffComdeck, _
                                 EIsag:=EIsag, EIhog_noshear:=EIhog, FvRd:=VbRd, _
                                 rho_concrete:=Slab.rhoW, _
                                 Mr:=tSave, _
                                 EIhog_k:=Deck.EIhog_k, EIhog_m:=Deck.EIhog_m, _
                                 gamma_G:=Europsf.gamg, gamma_Q:=Europsf.gamq, _
                                 Gk1a_sup:=lddr, Qk1a:=ldcr, Qk1b:=loadsw, Qk1c:=slw, _
                                 nospans:=Prop, deck_prop:=Deck.Prop, deck_em:=Deck.Em, deck_ix:=Deck.Ix, _
                                 Map:=csMap, RLP:=csRLP, xmP:=csxmP, _
                                 ManW:=csManW, Mapn:=csMapn, RLM:=csRLM, _
                                 VaW:=csVaW, VaMW:=csVaMW, _
                                 VaWMaxReac:=csVaWMaxReac, ManWMaxReac:=csManWMaxReac, VaMWMaxReac:=csVaMWMaxReac, _
                                 VaMMaxOverallShear:=csVaMMaxOverallShear, VAMWMaxIntermShear:=csVAMWMaxIntermShear, ManWMaxIntermShear:=csManWMaxIntermShear, _
                                 ManSLS:=csManSLS, VaSLSMaxHog:=csVaSLSMaxHog, VaSLS:=csVaSLS, _
                                 ManSLSMaxReac:=csManSLSMaxReac, RcUP:=csRcUP, _
                                 defC_excl:=defCExcl_cs, defC:=defC_cs, _
                                 load_concrete_incl_ponding:=loadInclPonding, load_ponding_component:=loadPonding, _
                                 FAIL:=bRedoLeff, fail_reason:=defLeffComdeck, _
                                 isPondingApplied:=bRecalcDefExclPonding, pd_max:=pd_max, _
                                 version:=curVer, Rmax:=Rc)
            ' loadInclPonding stays 0 unless calcCSForces_EC ran its ponding step. In that case
            ' dlc and dlcW fall back to the plain load slw; otherwise both take the
            ' ponding-inclusive load.
            lLoad.dlcp = loadPonding : lLoad.dlc = loadInclPonding : If loadInclPonding = 0 Then lLoad.dlc = slw : lLoad.dlcW = slw Else lLoad.dlc = loadInclPonding : lLoad.dlcW = loadInclPonding
            ' CS.Va gets the same value as CS.RLP, the reaction of the pattern with the smallest
            ' Map. ShearResistance_EC reads CS.Va for a single span.
            CS.Map = csMap : CS.RLP = csRLP : CS.Va = csRLP
            CS.xmP = csxmP : CS.ManW = csManW : CS.MaPn = csMapn : CS.RLM = csRLM
            CS.VaW = csVaW : CS.VaMW = csVaMW : CS.ManWMaxReac = csManWMaxReac : CS.VaWMaxReac = csVaWMaxReac : CS.VaMWMaxReac = csVaMWMaxReac : CS.RaMaxEndReac = Rc
            ' factoredLoad is the ULS line load: gamg times deck plus reinforcement, plus gamq
            ' times the concrete load and twice lLoad.ilc. With gamg 1.35, gamq 1.5, dld+reinft
            ' 0.2, dlc 2.5 and ilc 0.75, this gives 0.27 + 1.5 × 4.0 = 6.27.
            Dim factoredLoad As Single = Europsf.gamg * (lLoad.dld + lLoad.reinft) + Europsf.gamq * (lLoad.dlc + (2 * lLoad.ilc))
            ' Half the total load on Deck.Leff, less the residual moment spread over the span.
            ' With 6.27, Leff 3.0 and MrNResidual 1.5, this is 9.405 − 0.5 = 8.905.
            CS.RaMaxEndReacPlastic = factoredLoad * Deck.Leff / 2.0! - Deck.MrNResidual / Deck.Leff
            CS.VaMMaxOverallShear = csVaMMaxOverallShear : CS.VAMWMaxIntermShear = csVAMWMaxIntermShear : CS.ManWMaxIntermShear = csManWMaxIntermShear
            CS.ManSLS = csManSLS : CS.VaSLSMaxHog = csVaSLSMaxHog : CS.VaSLS = csVaSLS : CS.ManSLSMaxReact = csManSLSMaxReac : CS.RcUP = csRcUP
            CS.def = defC_cs : CS.def1 = defCExcl_cs
            ' Uses the same formula as calcLoads_ponding, applied to the deflection without
            ' ponding (CS.def1 divided by 1000). rho 24 and def1 20 give 9.81 × 24 × 0.02 / 1.2 /
            ' 1000 ≈ 0.0039.
            Dim rho As Single = Slab.rhoW, dref As Single = CS.def1 / 1000.0!
            lLoad.dlcp_SuperPonding = 9.81 * rho * dref / 1.2 / 1000 'in kN/m2
            ' This adds to lLoad.dlc_SuperPonding rather than replacing it. The fire combination
            ' in GetFactoredLoad_UDL_EC reads the sum.
            lLoad.dlc_SuperPonding += lLoad.dlcp_SuperPonding
            ' pd_max is the largest pd over the five patch patterns; for a single span it keeps
            ' its starting value of 0.
            CS.pdist = pd_max
            ' This is True only when calcCSForces_EC reran the deflection with the ponding load
            ' added.
            AnOptions.isPondingApplied = bRecalcDefExclPonding
            '---
            If lError_Code Then
                ' On an error, the single-span override is undone before leaving, so SpanType
                ' returns to the user's value.
                If bSpanTypeChange Then SpanType = spanTypeSave
                Exit Sub
            End If
            ' Resistances are computed after the forces, and then the construction checks run in
            ' the order shown, all sharing FAIL and strix. chkBM is given Prop and the fresh
            ' holders rslt_m and rslt_v.
            Call calcResistances()
            Call ECDesignChecks.chkWebCrush(FAIL, strix)
            Call ECDesignChecks.chkBM(FAIL, fai, susb, mes, mel1, mem, vplrdwc, vrdwc, mv, melv, strix, rslt_m, rslt_v, Prop)
            Call ECDesignChecks.chkV(FAIL, mev, mes, vrd, mesv, vplrd, mnebar, melv, strix)
            Call ECDesignChecks.chkBMV(FAIL, strix)
            Call ECDesignChecks.chkWCandBM(FAIL, strix)
            Call ECDesignChecks.chkCSDeflection(Prop, FAIL, strix)
        End If
        '
        If bSpanTypeChange Then SpanType = spanTypeSave
        '
        Dim dld_ As Single, dlc_ As Single, reinf_ As Single, prop_ As Integer, defCS As Single, mpr As Single, vpr As Single
        Dim LeffNS As Single, clearSpanNS As Single
        ' The whole normal stage is skipped when AnOptions.PermanentFormwork is set.
        If Not AnOptions.PermanentFormwork Then
            If anCode = "NORM" Or anCode = "ALL" Then
                ' conStage 2 is passed to calcLoads, and the lLoad values it leaves are copied
                ' into dlc_, reinf_ and dld_ for the prop forces.
                conStage = 2
                Call calcLoads(conStage, slwLoad)
                dlc_ = lLoad.dlc : reinf_ = lLoad.reinft : dld_ = lLoad.dld : prop_ = Deck.Prop
                ' The normal-stage span values are stored on Slab. runPIMethod recomputes and
                ' stores the same values on each of its calls.
                Call calcNSLeff(SPAN, SupWidth, typeofdeck, Deck.bearingW, Slab.h, Deck.yp, LeffNS, clearSpanNS)
                Slab.Leff = LeffNS : Slab.clearSpan = clearSpanNS
                ' defCS is the construction deflection in CS.def, which an ALL run has just set in
                ' the construction block.
                defCS = CS.def
                ' Prop is rebuilt from the restored SpanType, so it can differ from the
                ' construction value when that stage was forced to single span. getPropForces
                ' receives the span divided into Prop equal parts.
                Prop = (Deck.Prop + 1) * SpanType
                Call getPropForces(Prop, Slab.Leff / Prop, dlc_, reinf_, dld_, prop_, defCS, mpr, vpr)
                ' calcPIMdeflection reads CS.Vpr, so getPropForces must run before it.
                CS.defP = mpr : CS.Vpr = vpr
                '

                '---
                Call MinimumMesh(FAIL, "")
                ' The remaining normal-stage checks are skipped when an error code is already set.
                If lError_Code Then Exit Sub
                ' EC
                Call ECDesignChecks.chkBM(FAIL, fai, susb, mes, mel1, mem, vplrdwc, vrdwc, mv, melv, strix, rslt_pim.slab_res1_uls_lc1, rslt_pim.slab_res2_uls_lc2, -1)
                ' Starts at 0 and receives the extra transverse area from MinimumTransverseBar,
                ' which also flags the line-load rows before the shear-bond check.
                Dim additionalTransverseBarReinf As Single = 0.0!
                Call MinimumTransverseBar(additionalTransverseBarReinf)
                Bar.Area_transv_reinf_concentr_load = additionalTransverseBarReinf
                Call ECDesignChecks.chkShearBond(FAIL, melv, strix)
                Call ECDesignChecks.chkV(FAIL, mev, mes, vrd, mesv, vplrd, mnebar, melv, strix)
                Call ECDesignChecks.chkPunchShear(mes, vax, menebar, melv, strx, mes1, mne1, mev1, mesv1, strix)
                ' Runs after getPropForces has set CS.Vpr and before the normal-stage deflection
                ' check.
                Call calcPIMdeflection(Slab.Leff)
                Call ECDesignChecks.chkNSDeflection(FAIL, strix)
                Call ECDesignChecks.chkDynamics(FAIL, fdyn, strix)
                '
                If Slab.reinfType = reinforcement_type.rtFibre Then
                    ' For fibre-reinforced slabs with Fibre.Flag set, having no fire data stops
                    ' the run with an error code, FAIL and a Reset.
                    If FireDataCount = 0 And Fibre.Flag Then lError_Code = eError.mesharea_undefined : lError_Message = "Fire fibre data were not supplied." : lError_Source = "Method: Analyse Module: Analysis 1.vb" : FAIL = True : Reset() : Exit Sub
                End If

                ' Fire check using the fire result holder. LeffCS is the construction span from
                ' calcCSLeff, which only the construction block sets.
                Call ECDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, thrd, LeffCS, _
                                 rslt_pim.slab_res6_fire)
                '
                If lError_Code Then Exit Sub
            End If
        End If
        '
        If lError_Code Then FAIL = True
    End Sub
    ''' <summary>
    ''' Fills the normal-stage deflections in NS. For each of the three serviceability combinations
    ''' it runs runPIMethod, keeps the peak deflection times 1000 and copies the per-segment
    ''' deflections. It then adds a prop-removal deflection for propped decks. Call it after CS.Vpr
    ''' is set; L is the span used in the prop formula.
    ''' </summary>
    Public Sub calcPIMdeflection(ByVal L As Single)
        ' needed because checklimitstatedeflection uses value
        'NO SIDESWAY CONTINUOUS SPANS DEFLECTION
        '
        Dim Map As Double = Double.NaN
        Dim bem As ArrayList = Nothing, bev As ArrayList = Nothing, _
            ufs As ArrayList = Nothing
        '
        Dim udl As Single, Av As Double
        Dim ec As New lorvara_cls_utils
        '
        runPIMethod(en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                    rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions, _
                    Map, bem, bev, ufs, udl, Av)
        ' The peak is the largest entry of the deflection list, scaled by 1000 and stored as
        ' Single. The next two calls do the same for the additional-load and dynamic combinations.
        NS.def = CSng(ec.get_maximum_of_arrayList(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection) * 1000)
        runPIMethod(en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                    rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes, _
                    Map, bem, bev, ufs, udl, Av)
        NS.defA = CSng(ec.get_maximum_of_arrayList(rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes.deflection) * 1000)
        runPIMethod(en_load_combination.sls_deflection_dynamic, _
                    rslt_pim.slab_res5_sls_deflection_dynamic, _
                    Map, bem, bev, ufs, udl, Av)
        NS.defD = CSng(ec.get_maximum_of_arrayList(rslt_pim.slab_res5_sls_deflection_dynamic.deflection) * 1000)

        ' All per-segment arrays are sized from the first combination's count, and the other two
        ' results are copied into arrays of that size.
        Dim num_of_segments As Integer = rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection.Count
        ReDim NS.defii(num_of_segments - 1)
        ReDim NS.defAi(num_of_segments - 1)
        ReDim NS.defDi(num_of_segments - 1)
        rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.deflection.CopyTo(NS.defii)
        rslt_pim.slab_res4_sls_deflection_imposed_additional_services_screeds_finishes.deflection.CopyTo(NS.defAi)
        rslt_pim.slab_res5_sls_deflection_dynamic.deflection.CopyTo(NS.defDi)

        ' Prop deflection from CS.Vpr, the span L converted to mm, Deck.Em and Deck.Ix_Long (set
        ' by runPIMethod). One prop uses 5/240 and two props 23/648.
        If Deck.Prop = 0 Then
            NS.defpr = 0
        ElseIf Deck.Prop = 1 Then
            NS.defpr = (5 / 240) * CS.Vpr * (L * 1000) ^ 3 / Deck.Em / Deck.Ix_Long
        ElseIf Deck.Prop = 2 Then
            NS.defpr = (23 / 648) * CS.Vpr * (L * 1000) ^ 3 / Deck.Em / Deck.Ix_Long
        End If
        '
        ReDim NS.defPropRem(num_of_segments - 1)
        ' Unpropped slabs leave defPropRem as the freshly created zero array.
        If Deck.Prop = 0 Then Exit Sub
        ' aTmp equals dTmp at midspan, so dTmp/aTmp is a shape factor that is 0 at the supports
        ' and 1 at midspan. At x = L/2 the bracket is −5L^4/16, so dTmp = 5L^4/384 × 10^9, which
        ' matches aTmp = 5/384 × L × (1000L)^3.
        Dim aTmp As Single = (5 / 384 * Slab.clearSpan * (Slab.clearSpan * 1000) ^ 3), _
            xTmp As Single, dTmp As Single
        For indx As Integer = 0 To num_of_segments - 1
            xTmp = CSng(rslt_pim.slab_res3_sls_deflection_imposed_occupancy_partitions.element_centroid_from_origin(indx))
            dTmp = -1 / 24 * (2 * Slab.clearSpan * xTmp ^ 3 - xTmp ^ 4 - Slab.clearSpan ^ 3 * xTmp) * 10 ^ 9 ' (2 L x ^ 3 - x ^ 4 - L^3 x) * 10^9
            ' Each segment gets defpr scaled by the shape factor at its centroid and divided by
            ' 1000.
            NS.defPropRem(indx) = dTmp / aTmp * NS.defpr / 1000
        Next
        '
    End Sub

    ''' <summary>
    ''' Runs the slab analysis object for one load combination. For the ULS, fire and deflection
    ''' combinations it builds one full-span UDL segment plus one segment per row of lLoad.all and
    ''' lLoad.ALR; other combinations get only the UDL. It also refreshes the slab and deck second
    ''' moments and sets up EC_slab_PIM. It returns the results in slab_res, plus UF_max, the bem,
    ''' bev and ufs lists, the shear-diagram area and the UDL used.
    ''' </summary>
    Public Sub runPIMethod(ByVal LC As en_load_combination, _
                           ByRef slab_res As pim_results_type, _
                           ByRef maxUF As Double, _
                           ByRef bem As ArrayList, _
                           ByRef bev As ArrayList, _
                           ByRef ufs As ArrayList, _
                           ByRef total_udl As Single, _
                           ByRef Av As Double)
        '
        Dim slab_span As Double
        Dim pim_points() As EC_slab_member_check.EC_slab_PIM.pim_point_indx = Nothing
        Dim num_of_points As Integer = 0, num_of_load_pts_per_segment As Integer = 2
        '
        '1. check the number of segments
        Select Case LC
            Case en_load_combination.EC_lc1, en_load_combination.EC_lc2, en_load_combination.fire, _
                en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                en_load_combination.sls_deflection_dynamic
                ' One extra segment per additional load row. For example, two rows in lLoad.all
                ' and one in lLoad.ALR give 4 segments.
                num_of_points = 1 + NUMALL + NUMALR
            Case Else
                num_of_points = 1
        End Select
        '
        For num_indx As Integer = 0 To num_of_points - 1
            ' The array grows one segment at a time, and each segment gets a start point and an
            ' end point.
            ReDim Preserve pim_points(num_indx)
            ReDim Preserve pim_points(num_indx).pt(num_of_load_pts_per_segment - 1)
        Next num_indx
        '2. set the udl for the span due to deck + reinforcement + concrete
        Dim dld_ As Single, dlc_ As Single, ilo_ As Single, scs_ As Single, _
            sfi_ As Single, ilp_ As Single, ssd_ As Single, reinf_ As Single
        ' The outputs are fresh zeros, so for any combination that GetFactoredLoad_UDL_EC does not
        ' handle, every component and the total stay 0.
        Call GetFactoredLoad_UDL_EC(LC, dld_, dlc_, ilo_, scs_, _
                          sfi_, ilp_, ssd_, reinf_)
        total_udl = dld_ + dlc_ + reinf_ + ilo_ + ilp_ + scs_ + sfi_ + ssd_
        ' Fire.total_UDL keeps the full fire UDL, which the selection below does not change.
        If LC = en_load_combination.fire Then Fire.total_UDL = total_udl
        '
        Dim psi0 As Single = 0.1
        ' The deflection combinations replace the total. Occupancy uses ilo + ilp, additional uses
        ' scs + ssd + sfi, and dynamic adds all the other parts to psi0 (0.1 here) times ilo +
        ' ilp. For example, ilo + ilp of 3.0 with the rest totalling 4.0 gives 4.3.
        Select Case LC
            Case en_load_combination.sls_deflection_imposed_occupancy_partitions
                total_udl = ilo_ + ilp_
            Case en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes
                total_udl = scs_ + ssd_ + sfi_
            Case en_load_combination.sls_deflection_dynamic
                total_udl = psi0 * (ilo_ + ilp_) + dld_ + dlc_ + reinf_ + sfi_ + scs_ + ssd_
        End Select
        '
        '3. set the UDLs for the segments (could be for all and ALR for certains LCs
        '   and set the points accordingly
        Dim loc_ALL(NUMALL) As Single, loc_ALR(NUMALR) As Single
        ' The arrays run from 0 to the row counts, but only entries from 1 up are filled and read,
        ' matching the 1-based rows of lLoad.all and lLoad.ALR.
        If LC = en_load_combination.EC_lc1 Or LC = en_load_combination.EC_lc2 Or _
            LC = en_load_combination.fire Or _
            LC = en_load_combination.sls_deflection_imposed_occupancy_partitions Or _
            LC = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Or _
            LC = en_load_combination.sls_deflection_dynamic Then
            Call getFactoredLoadEC_Additional(LC, loc_ALL, loc_ALR)
        End If
        '
        Dim Leff As Single, clearSpanNS As Single
        ' Normal-stage spans are stored on Slab. The fire combination analyses over Fire.Leff
        ' instead of Slab.Leff.
        Call calcNSLeff(SPAN, SupWidth, typeofdeck, Deck.bearingW, Slab.h, Deck.yp, Leff, clearSpanNS)
        Slab.Leff = Leff : Slab.clearSpan = clearSpanNS
        slab_span = Double.NaN
        Select Case LC
            Case en_load_combination.fire
                slab_span = Fire.Leff
            Case Else
                slab_span = Slab.Leff
        End Select
        ' Additional loads are positioned from the SPAN ends, so this half-difference shifts them
        ' onto the analysed span. SPAN 3.0 and span 2.9 give 0.05, so a load from 1500 to 1600 mm
        ' then lies at 1.45 to 1.55 m.
        Dim loading_zone_offset_from_supports As Double = (SPAN - slab_span) / 2.0#
        'm4
        pim_points(0).pt(0).coord = 0.0#
        pim_points(0).pt(0).type = pim_pttype.ptStart
        pim_points(0).pt(0).load_value = total_udl
        pim_points(0).pt(1).coord = slab_span
        pim_points(0).pt(1).type = pim_pttype.ptEnd
        pim_points(0).pt(1).load_value = total_udl
        pim_points(0).loading_width = 1.0#
        pim_points(0).perpendicular = False
        pim_points(0).load_type = EC_slab_member_check.EC_slab_PIM.en_load_type.full_UDL
        pim_points(0).WidthLimitSlabEdge = 1.0#
        '
        'm5
        If LC = en_load_combination.EC_lc1 Or LC = en_load_combination.EC_lc2 Or _
            LC = en_load_combination.fire Or _
            LC = en_load_combination.sls_deflection_imposed_occupancy_partitions Or _
            LC = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Or _
            LC = en_load_combination.sls_deflection_dynamic Then
            Dim c_a As Integer = 0, counter As Integer = 0
            ' Line loads read start and end positions from columns 4 and 5, the loading width from
            ' column 2 and the edge limit from column 13, all divided by 1000. Start and end are
            ' clamped at 0 after the offset.
            For indx As Integer = 1 To NUMALL
                c_a += 1 : counter += 1
                pim_points(counter).pt(0).coord = Math.Max(lLoad.all(c_a, 4) / 1000 - loading_zone_offset_from_supports, 0)
                pim_points(counter).pt(0).type = pim_pttype.ptStart
                pim_points(counter).pt(0).load_value = loc_ALL(c_a)
                pim_points(counter).pt(1).coord = Math.Max(lLoad.all(c_a, 5) / 1000 - loading_zone_offset_from_supports, 0)
                pim_points(counter).pt(1).type = pim_pttype.ptEnd
                pim_points(counter).pt(1).load_value = loc_ALL(c_a)
                pim_points(counter).loading_width = lLoad.all(c_a, 2) / 1000
                pim_points(counter).perpendicular = False
                pim_points(counter).load_type = EC_slab_member_check.EC_slab_PIM.en_load_type.line_load
                pim_points(counter).WidthLimitSlabEdge = lLoad.all(c_a, 13) / 1000
            Next
            Dim c_r As Integer = 0
            For indx As Integer = 1 To NUMALR
                c_r += 1 : counter += 1
                ' Perpendicular loads are centred on column 4 with the width in column 2: centre
                ' 1500 and width 400 give 1.3 to 1.7 m before the offset. Their loading width is 1
                ' and their edge limit is the fixed 99000.
                pim_points(counter).pt(0).coord = Math.Max((lLoad.ALR(c_r, 4) - lLoad.ALR(c_r, 2) / 2.0!) / 1000 - loading_zone_offset_from_supports, 0)
                pim_points(counter).pt(0).type = pim_pttype.ptStart
                pim_points(counter).pt(0).load_value = loc_ALR(c_r)
                pim_points(counter).pt(1).coord = Math.Max((lLoad.ALR(c_r, 4) + lLoad.ALR(c_r, 2) / 2.0!) / 1000 - loading_zone_offset_from_supports, 0)
                pim_points(counter).pt(1).type = pim_pttype.ptEnd
                pim_points(counter).pt(1).load_value = loc_ALR(c_r)
                pim_points(counter).loading_width = 1.0#
                pim_points(counter).perpendicular = True
                pim_points(counter).load_type = EC_slab_member_check.EC_slab_PIM.en_load_type.line_load
                pim_points(counter).WidthLimitSlabEdge = 99000
            Next
        End If
        '
        '4. main call
        Dim Ixu_ As Double, Ixc_ As Double, _
            Ixmean As Double, Ix_dyn As Double, x_ As Double, y_ As Double, _
            Ix_long_mean As Double
        '
        Call ElasPro(Ixu_, Ixc_, 1)
        ' ElasPro mode 1 gives two second moments, stored as Slab.Ixu and Slab.Ixc. Deep decks use
        ' the second alone and other decks the average of the two, so 12 and 8 give 10.
        Slab.Ixu = CSng(Ixu_) : Slab.Ixc = CSng(Ixc_)
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            Ixmean = Ixc_
        Else
            Ixmean = (Ixu_ + Ixc_) / 2.0
        End If
        Deck.Ix_mean = CSng(Ixmean) : Slab.Ix_mean = CSng(Ixmean)
        '
        Call ElasPro(x_, y_, 2)
        ' Mode 2 supplies the dynamic second moment from its second output only.
        Ix_dyn = y_
        Deck.Ix_dyn = Ix_dyn
        '
        '5. longitudinal shear - if a concrete slab
        Dim xtemp_ As Double, ytemp_ As Double   'long
        ' Mode 3 gives the pair for Deck.Ix_Long, averaged in the same way. calcPIMdeflection uses
        ' it for the prop deflection after calling this method.
        Call ElasPro(xtemp_, ytemp_, 3)
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            Ix_long_mean = ytemp_
        Else : Ix_long_mean = (xtemp_ + ytemp_) / 2.0#
        End If
        Deck.Ix_Long = CSng(Ix_long_mean)
        '
        'create the PIM object
        Dim pim_obj As New EC_slab_member_check.EC_slab_PIM()
        With pim_obj
            .LoadSegments = pim_points
            .slab_span = slab_span
            ' Values are converted for the slab object: mm lengths are divided by 1000, mm² areas
            ' by 10^6, and the stresses py, tau and fck are multiplied by 1000.
            .depth_of_concrete_above_ribs = (Slab.h - Deck.h) / 1000
            .Ap_profile_gross_area = (Deck.Ap) / 1000000
            .fypd = Deck.py * 1000
            Dim Abar As Double = Double.NaN
            ' Bar area per metre width: A 78.54 at st 200 gives 392.7 mm², which is 3.927 × 10^-4
            ' m².
            Abar = (Bar.A * 1000) / Deck.st / 1000000
            .Abar_bar_reinf_area = Abar 'per m width
            Dim Ape_ As Double = Deck.Ape / 1000000
            ' Area-weighted height of bar and deck steel. Abar 4 × 10^-4 at yr 100 and Ape 1.2 ×
            ' 10^-3 at yp 30 give (0.04 + 0.036) / 0.0016 = 47.5.
            Dim Yenafc As Double = (Abar * Bar.yr + Ape_ * Deck.yp) / (Abar + Ape_)   'mm
            .fybar = Bar.py * 1000
            .tau_uRd = Deck.tau * 1000
            .fcd = Slab.fck * 1000 / Europsf.gamc
            '
            .Ape_effective_area_of_steel_sect = (Deck.Ape) / 1000000
            .depth_of_deck = Deck.h / 1000
            .deck_ENA_dist_from_bottom_of_deck = Yenafc / 1000
            .deck_PNA_dist_from_bottom_of_deck = Deck.PNA / 1000 'from bottom of the slab
            .depth_of_finishes = Slab.hs / 1000
            .Mpa_design_plastic_resist_moment_eff_sect = Deck.MrP
            ' Both side limits take the fixed 100000, whatever the slab geometry.
            .Slab_Width_limit_Side1 = 100000
            .Slab_Width_limit_Side2 = 100000
            .sheet_thickness = Deck.t / 1000
            ' The stud count uses whole Deck.st spacings per 1000, while the per-metre value keeps
            ' the fraction. Two studs at st 300 give 6 and about 6.67.
            If Stud.Use Then
                .num_of_studs = CInt(Stud.No * Math.Floor(1000 / Deck.st))
                .num_of_studs_per_meter = Stud.No * (1000 / Deck.st)
            Else
                .num_of_studs = 0
                .num_of_studs_per_meter = 0
            End If
            ' The stud distance from the sheet end is fixed at 1.65 stud diameters.
            .dist_of_studs_from_end_of_sheeting = 1.65 * Stud.Dia / 1000
            .dia_of_studs = Stud.Dia / 1000
            .youngMod = Deck.Em * 1000000 'kN/m2
            'kN.m^2 -> kN.m^2 div by (10^12)
            Select Case LC
                Case en_load_combination.EC_lc1, en_load_combination.EC_lc2, en_load_combination.fire
                    .Imajor = Deck.Ix_mean / 1.0E+12F
                Case en_load_combination.sls_deflection_dynamic
                    .Imajor = Deck.Ix_dyn / 1.0E+12F
                Case en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes
                    .Imajor = Deck.Ix_mean / 1.0E+12F
                Case en_load_combination.sls_deflection_imposed_occupancy_partitions
                    .Imajor = Deck.Ix_mean / 1.0E+12F
            End Select

        End With
        '
        Dim long_shear_meth As en_longShearMeth = Deck.LongShearMeth
        ' The object is indexed with the deck's longitudinal shear method, and its results are
        ' copied to the ByRef outputs.
        slab_res = pim_obj(long_shear_meth)
        maxUF = slab_res.UF_max
        bem = slab_res.bem_for_moment_and_longShear
        bev = slab_res.bev_for_vertical_shear
        ufs = slab_res.UF_pim
        Av = slab_res.results_shear_diagram_area
        '
    End Sub

    ''Gives the shear resistance value in kN for the EC3 case
    Public Sub ShearResistance_EC(ByVal nospans As Integer, _
                                  ByRef fbv As Double, _
                                  ByRef V_bRd As Double, ByRef UF As Double)
        ' Builds the deck web geometry from Deck.st, wcr, wtr, h and t in metres and degrees, with
        ' strength and modulus in Pa. It passes these and VEd to
        ' EC_CS_slab_Shear_resist_Cross_section, which returns fbv, V_bRd and UF. For nospans 1,
        ' VEd comes from CS.Va; for any other value it comes from CS.VaMMaxOverallShear, converted
        ' from kN by ×1000.
        Dim ec As New EC_slab_section_check
        Dim StiffAtSupp As en_EC_metal_sheet_stiffening_at_support = en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
        StiffAtSupp = en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
        '
        Dim Web_Width As Double = (Deck.st - Deck.wcr + Deck.wtr) / 2.0! / 1000
        Dim inclined_length As Double = Math.Sqrt((Web_Width - Deck.wtr / 1000) ^ 2 + (Deck.h / 1000 - Deck.t / 1000) ^ 2)
        Dim webHeightHI As Double = (Deck.h - Deck.t) / 1000
        Dim st_wcr As Double = Deck.st - Deck.wcr
        Dim alpha_angle_in_radians As Double
        Dim rslt As Types_base.rslt_int
        ' When st − wcr is below wtr, the run for the angle is half of wtr − (st − wcr) instead,
        ' which stays positive. For example, st 300, wcr 260 and wtr 60 give 0.01 m.
        If st_wcr < Deck.wtr Then
            Dim tmp_smallWeb_Width As Double = (Deck.wtr - st_wcr) / 2000.0
            alpha_angle_in_radians = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / tmp_smallWeb_Width)
        Else
            alpha_angle_in_radians = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (Web_Width - Deck.wtr / 1000))
        End If
        Dim t As Double = Deck.t / 1000
        Dim gamm0 As Double = Europsf.gamm0
        Dim VEd As Double = Double.NaN
        ' VEd is taken from the CS values held when this runs. In Analyse_EC that is before
        ' calcCSForces_EC of the same run.
        If nospans = 1 Then VEd = CS.Va * 1000 Else VEd = CS.VaMMaxOverallShear * 1000
        ' Strength and modulus are given in Pa (py × 10^6, Em × 10^9) to match the metre geometry.
        Dim fy_str As Double = Deck.py * 1000000
        Dim E_str As Double = Deck.Em * 10 ^ 9
        Dim St As Double = Deck.st / 1000
        Dim alpha_angle_in_degrees As Double = alpha_angle_in_radians * 180 / Math.PI
        '
        '1. Check section capacity for shear at supports
        '    E/Ta = 1/tan(aplha_angle)
        ec.EC_CS_slab_Shear_resist_Cross_section(webHeightHI, _
                                                 inclined_length, _
                                                 St, _
                                                 t, _
                                                 alpha_angle_in_degrees, _
                                                 gamm0, _
                                                 VEd, _
                                                 fy_str, _
                                                 E_str, _
                                                 StiffAtSupp, _
                                                 fbv, _
                                                 V_bRd, _
                                                 UF, _
                                                 strix, _
                                                 rslt)

    End Sub

    ''' <summary>
    ''' Turns a deflection into an extra concrete load and returns that component along with the
    ''' total. The component grows in proportion to defC, so doubling the deflection doubles it.
    ''' </summary>
    Public Sub calcLoads_ponding(ByVal rho As Double, _
                                 ByVal defC As Double, _
                                 ByVal load_concrete_excl_ponding As Double, _
                                 ByRef load_concrete_incl_ponding As Double, _
                                 ByRef load_ponding_component As Double)
        ''''' calculates point loads due to ponding
        ''''' rho: slab density kN/m3
        ''''' defC: slab composite deflection mm
        '' loadP: value returned kN/m2
        '
        Dim dref As Double = defC / 1000
        ' Example: rho 24 and defC 10 give 9.81 × 24 × 0.01 / 1.2 / 1000 ≈ 0.00196, which is added
        ' to load_concrete_excl_ponding.
        load_ponding_component = 9.81 * rho * dref / 1.2 / 1000 'in kN/m2
        load_concrete_incl_ponding = load_ponding_component + load_concrete_excl_ponding
    End Sub
    ''' <summary>
    ''' Scans the rows of lLoad.all and lLoad.ALR, clears and then sets the flags in columns 14 and
    ''' 15 of each row, and returns 0.2 × Deck.Ape if any row triggers, or 0 if none does.
    ''' </summary>
    Public Sub MinimumTransverseBar(ByRef AddBarReinf As Single)
        ' if load is concentrated i.e. smaller than half the sheeting span
        ' the tranverse reinforncement is 20% of the distributed bar reinf
        ' assumed area of transverse bars is of much larger diammeter bars
        ' and are much fewer in number than the distributed bars none fixed
        ' to the profiles peaks
        '
        Dim Apm As Single = 0.0
        Dim wrk As Single, percent As Single, load As Single
        For indx As Integer = 1 To NUMALL
            lLoad.all(indx, 14) = 0
            lLoad.all(indx, 15) = 0
            ' Only rows typed "L" are assessed, but columns 14 and 15 of every row are cleared
            ' first.
            If lLoad.ALLt(indx) = "L" Then
                ' wrk is the load length in m and load its total; percent is column 1 over the
                ' width in column 2, times 1000. For example, 5 over 1000 to 2500 mm with width
                ' 500 gives wrk 1.5, load 7.5 (not above 7.5) and percent 10, so flag 2 is set.
                wrk = (lLoad.all(indx, 5) - lLoad.all(indx, 4)) / 1000
                load = lLoad.all(indx, 1) * wrk
                percent = (lLoad.all(indx, 1) / lLoad.all(indx, 2)) * 1000
                ' A total above 7.5 always triggers, with flag 3 when percent is above 5 and flag
                ' 1 otherwise. Below that total, only percent above 5 triggers, with flag 2.
                If load > 7.5 Then
                    If percent > 5 Then
                        lLoad.all(indx, 14) = -1 'anny value that is not null (CS)
                        lLoad.all(indx, 15) = 3
                    Else
                        lLoad.all(indx, 14) = -1
                        lLoad.all(indx, 15) = 1
                    End If
                    Apm = Math.Max(Apm, 0.2 * Deck.Ape)
                Else
                    If percent > 5 Then
                        lLoad.all(indx, 14) = -1
                        lLoad.all(indx, 15) = 2
                        Apm = Math.Max(Apm, 0.2 * Deck.Ape)
                    End If
                End If
            End If
        Next
        '
        For indx As Integer = 1 To NUMALR
            lLoad.ALR(indx, 14) = 0
            lLoad.ALR(indx, 15) = 0
            If lLoad.ALRt(indx) = "L" Then
                percent = (lLoad.ALR(indx, 1) / lLoad.ALR(indx, 2)) * 1000
                ' Perpendicular rows use only the percent test and set flag 2; the Else branch
                ' leaves Apm unchanged.
                If percent > 5 Then
                    Apm = Math.Max(Apm, 0.2 * Deck.Ape)
                    lLoad.ALR(indx, 14) = -1
                    lLoad.ALR(indx, 15) = 2
                Else
                    Apm = Math.Max(Apm, 0.0!)
                End If
            End If
        Next
        ' Apm is a maximum over rows, so several triggering rows still give 0.2 × Ape.
        AddBarReinf = Apm
    End Sub
    '
    Public Sub GetFactoredLoad_UDL_EC(ByVal EC_combination_case As en_load_combination _
            , ByRef dld As Single _
            , ByRef dlc As Single _
            , ByRef ilo As Single _
            , ByRef scs As Single _
            , ByRef sfi As Single _
            , ByRef ilp As Single _
            , ByRef ssd As Single, ByRef reinf As Single)

        '----------
        If EC_combination_case = en_load_combination.EC_lc1 Then
            ' Returns the UDL components for one combination. lc1 factors dld, dlc, scs, sfi, ssd
            ' and reinf by gamg, and ilo and ilp by gamq × psi0; with gamq 1.5 and psi0 0.7, ilo
            ' 2.0 becomes 2.1. The deflection combinations return unfactored loads, and any
            ' combination not listed leaves the outputs as passed in.
            dld = lLoad.dld * Europsf.gamg
            dlc = lLoad.dlc * Europsf.gamg
            ilo = lLoad.ilo * Europsf.gamq * Europsf.psi0
            scs = lLoad.scs * Europsf.gamg
            sfi = lLoad.sfi * Europsf.gamg
            ilp = lLoad.ilp * Europsf.gamq * Europsf.psi0
            ssd = lLoad.ssd * Europsf.gamg
            reinf = lLoad.reinft * Europsf.gamg
            '
        ElseIf EC_combination_case = en_load_combination.EC_lc2 Then
            ' lc2 adds xi to the gamg terms and uses gamq alone on ilo and ilp. For example, xi
            ' 0.85 and gamg 1.35 turn dld 1.0 into about 1.1475.
            dld = lLoad.dld * Europsf.gamg * Europsf.xi
            dlc = lLoad.dlc * Europsf.gamg * Europsf.xi
            ilo = lLoad.ilo * Europsf.gamq
            scs = lLoad.scs * Europsf.gamg * Europsf.xi
            sfi = lLoad.sfi * Europsf.gamg * Europsf.xi
            ilp = lLoad.ilp * Europsf.gamq
            ssd = lLoad.ssd * Europsf.gamg * Europsf.xi
            reinf = lLoad.reinft * Europsf.gamg * Europsf.xi
            '
            '
        ElseIf EC_combination_case = en_load_combination.sls_deflection_imposed_occupancy_partitions _
                Or _
               EC_combination_case = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Or _
               EC_combination_case = en_load_combination.sls_deflection_dynamic Then
            dld = lLoad.dld : dlc = lLoad.dlc : ilo = lLoad.ilo : scs = lLoad.scs : sfi = lLoad.sfi : ilp = lLoad.ilp : ssd = lLoad.ssd : reinf = lLoad.reinft
            '
        ElseIf EC_combination_case = en_load_combination.fire Then
            dld = lLoad.dld
            ' Fire takes the concrete load from dlc_SuperPonding, which the construction stage
            ' accumulates, scaled by Slab.rhoD / Slab.rhoW. ilo and ilp are multiplied by psi1 and
            ' the rest are unfactored.
            dlc = lLoad.dlc_SuperPonding * Slab.rhoD / Slab.rhoW
            ilo = Europsf.psi1 * lLoad.ilo
            scs = lLoad.scs
            sfi = lLoad.sfi
            ilp = Europsf.psi1 * lLoad.ilp
            ssd = lLoad.ssd
            reinf = lLoad.reinft
        End If
        '----------
    End Sub


    ''' <summary>
    ''' Fills entries 1 to the upper bound of loc_ALL and loc_ALR with factored intensities. Each is
    ''' the row's column 1 times a factor dc chosen by row type: "S" and "D" rows take the permanent
    ''' factor and "L" rows the imposed one. ALR values are also divided by the column 2 width in
    ''' metres.
    ''' </summary>
    Public Sub getFactoredLoadEC_Additional(ByVal load_case As en_load_combination, _
                                            ByRef loc_ALL() As Single, ByRef loc_ALR() As Single)

        Dim psi_live As Single, gamma_live As Single, dc As Single
        Dim load_factor As Single = 1.0!
        ' These start as the Europsf factors and are overwritten only in the deflection and fire
        ' cases, so lc1 and lc2 keep gamg and gamq.
        Dim loc_gamg As Double = Europsf.gamg, loc_gamq As Double = Europsf.gamq
        For indx As Integer = 1 To UBound(loc_ALL)
            'line load
            Select Case load_case
                ' lc1 gives permanent rows gamg and imposed rows gamq × psi0. lc2 gives permanent
                ' rows gamg × xi and imposed rows gamq.
                Case en_load_combination.EC_lc1
                    psi_live = Europsf.psi0 : gamma_live = 1.0!
                Case en_load_combination.EC_lc2
                    psi_live = 1.0! : gamma_live = Europsf.xi
                ' Deflection combinations are unfactored. Occupancy zeroes the permanent factor
                ' and additional zeroes the imposed one, so each sees only its own row types;
                ' dynamic keeps both at 1.
                Case en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                    en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                    en_load_combination.sls_deflection_dynamic
                    psi_live = 1.0! : gamma_live = 1.0! : loc_gamg = 1.0# : loc_gamq = 1.0#
                    If load_case = en_load_combination.sls_deflection_imposed_occupancy_partitions Then loc_gamg = 0.0#
                    If load_case = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Then loc_gamq = 0.0#
                Case en_load_combination.fire
                    '
                    load_factor = Europsf.psi1
                    psi_live = 1.0! : gamma_live = 1.0! : loc_gamg = 1.0# : loc_gamq = 1.0#
            End Select
            '
            Select Case lLoad.ALLt(indx)
                Case "S"
                    dc = loc_gamg * gamma_live
                Case "D"
                    dc = loc_gamg * gamma_live
                Case "L"
                    dc = loc_gamq * psi_live * load_factor
            End Select
            loc_ALL(indx) = lLoad.all(indx, 1) * dc
        Next
        For indx As Integer = 1 To UBound(loc_ALR)
            'line load
            Select Case load_case
                Case en_load_combination.EC_lc1
                    psi_live = Europsf.psi0 : gamma_live = 1.0!
                Case en_load_combination.EC_lc2
                    psi_live = 1.0! : gamma_live = Europsf.xi
                Case en_load_combination.sls_deflection_imposed_occupancy_partitions, _
                    en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes, _
                    en_load_combination.sls_deflection_dynamic
                    psi_live = 1.0! : gamma_live = 1.0! : loc_gamg = 1.0# : loc_gamq = 1.0#
                    If load_case = en_load_combination.sls_deflection_imposed_occupancy_partitions Then loc_gamg = 0.0#
                    If load_case = en_load_combination.sls_deflection_imposed_additional_services_screeds_finishes Then loc_gamq = 0.0#
                Case en_load_combination.fire
                    load_factor = Europsf.psi1
                    psi_live = 1.0! : gamma_live = 1.0! : loc_gamg = 1.0# : loc_gamq = 1.0#
            End Select
            '
            Select Case lLoad.ALRt(indx)
                Case "S"
                    dc = loc_gamg * gamma_live
                Case "D"
                    dc = loc_gamg * gamma_live
                Case "L"
                    dc = loc_gamq * psi_live * load_factor
            End Select
            ' Example: column 1 of 5 over a width of 500 mm gives 10 per metre before dc is
            ' applied.
            loc_ALR(indx) = lLoad.ALR(indx, 1) / (lLoad.ALR(indx, 2) / 1000.0!) * dc
        Next

    End Sub

    ''' <summary>
    ''' Construction-stage forces and deflections, computed in N-based units and returned in kN. It
    ''' first finds the deflection under Gk1a_sup + Qk1c and reruns it with a ponding load when the
    ''' test below requires it. For two or more spans it then runs five patch-load patterns and
    ''' merges them into envelope values. A single span sets only Map, RLP, the deflections and the
    ''' ponding outputs. Unequal double spans also get RcUP from an extra run.
    ''' </summary>
    Public Sub calcCSForces_EC(ByVal SPAN_1 As Double, ByVal SPAN_2 As Double, ByVal SPAN_3 As Double, _
                               ByVal leff As Double, _
                               ByVal EIsag As Double, ByVal EIhog_noshear As Double, ByVal FvRd As Double, _
                               ByVal rho_concrete As Double, ByVal Mr As Double, _
                               ByVal EIhog_k As Double, ByVal EIhog_m As Double, _
                               ByVal gamma_G As Double, ByVal gamma_Q As Double, _
                               ByVal Gk1a_sup As Double, ByVal Qk1a As Double, _
                               ByVal Qk1b As Double, ByVal Qk1c As Double, _
                               ByVal nospans As Integer, _
                               ByVal deck_prop As Integer, _
                               ByVal deck_em As Double, _
                               ByVal deck_ix As Double, _
                               ByRef Map As Double, ByRef RLP As Double, _
                               ByRef xmP As Double, ByRef ManW As Double, _
                               ByRef Mapn As Double, ByRef RLM As Double, _
                               ByRef VaW As Double, ByRef VaMW As Double, _
                               ByRef VaWMaxReac As Double, _
                               ByRef ManWMaxReac As Double, _
                               ByRef VaMWMaxReac As Double, _
                               ByRef VaMMaxOverallShear As Double, _
                               ByRef VAMWMaxIntermShear As Double, _
                               ByRef ManWMaxIntermShear As Double, _
                               ByRef ManSLS As Double, _
                               ByRef VaSLSMaxHog As Double, _
                               ByRef VaSLS As Double, _
                               ByRef ManSLSMaxReac As Double, _
                               ByRef RcUP As Double, _
                               ByRef defC_excl As Double, ByRef defC As Double, _
                               ByRef load_concrete_incl_ponding As Double, ByRef load_ponding_component As Double, _
                               ByRef FAIL As Boolean, ByRef fail_reason As String, _
                               ByRef isPondingApplied As Boolean, _
                               ByRef pd_max As Double, _
                               ByVal version As curVersion_index, _
                               ByRef Rmax As Double)
        '
        isPondingApplied = False
        ' SPAN_3 always equals SPAN_1 here, and for three or more spans SPAN_2 does too, so the
        ' three-span case analyses equal spans. Two spans keep their own SPAN_2.
        SPAN_3 = SPAN_1 : If nospans >= 3 Then SPAN_2 = SPAN_1
        ' All arguments are ByVal, so these conversions only affect local copies: kN quantities
        ' ×1000 and both EI values ÷ 10^6.
        Mr = Mr * 1000 : EIsag = EIsag / (10 ^ 6) : EIhog_noshear = EIhog_noshear / (10 ^ 6)
        Gk1a_sup = Gk1a_sup * 1000 : Qk1a = Qk1a * 1000 : Qk1b = Qk1b * 1000 : Qk1c = Qk1c * 1000 : FvRd = FvRd * 1000 'in N units, Nm2, Nmm2
        '1.  beam with equations
        Dim IEM_ As New lorvara_IEM_method()
        Dim bb As New lorvara_cls_SimpleBeamEquations()
        Dim ec As New lorvara_cls_utils
        Dim s1ULS As Double = 0.0#, s2ULS As Double = 0.0#, s3ULS As Double = 0.0#, pULS As Double = 0.0#, _
            s1SLS As Double = 0.0#, s2SLS As Double = 0.0#, s3SLS As Double = 0.0#, pSLS As Double = 0.0#, _
            pStart As Double = 0.0#, pEnd As Double = 0.0#
        Dim defl_sls As Double() = Nothing, vset_sls As Double() = Nothing, mset_sls As Double() = Nothing
        Dim is_prop_adj_approch_req As Boolean
        Dim bm1 As Double, bm2 As Double, reac1 As Double, reac2 As Double
        '
        Dim loc_pdlim As Single = 100
        ' Only double spans differing by more than 0.01 need the extra reaction run at the end.
        If nospans = 2 And Math.Abs(SPAN_1 - SPAN_2) > 0.01 Then
            is_prop_adj_approch_req = True
        Else
            is_prop_adj_approch_req = False
        End If
        '----------------------
        Select Case nospans
            Case 1
                ' Single span: a simple beam with load factors of 1, with the deflection scaled by
                ' 1000.
                Call bb.calcForces_brimelix_unpropped_simply_supported_span(leff, nospans, deck_em * 10 ^ 9, deck_ix / 10 ^ 12, 1.0, 1.0, _
                                                                          Gk1a_sup, Qk1a, Qk1b, Qk1c, _
                                                                          bm1, bm2, reac1, reac2, defC)
                defC = defC * 1000
            Case 2
                ' calculate the load between the supports for the cantilever length at slab ends
                IEM_.EIhog_k = EIhog_k : IEM_.EIhog_m = EIhog_m : IEM_.EIhog_noshear = EIhog_noshear : IEM_.EIsag = EIsag : IEM_.FvRd = FvRd
                s1SLS = (Gk1a_sup + Qk1c)
                ' Two spans are passed with zero-length outer spans, both loaded by Gk1a_sup +
                ' Qk1c. defC is the magnitude of the most negative deflection, times 1000.
                Call IEM_.main(0, SPAN_1, SPAN_2, 0, s1SLS, s1SLS, pSLS, pStart, pEnd, defl_sls, vset_sls, mset_sls)
                defC = Math.Abs(ec.get_minimum_of_array(defl_sls))
                defC = defC * 1000
            Case Else
                ' calculate the load between the supports for the cantilever length at slab ends
                IEM_.EIhog_k = EIhog_k : IEM_.EIhog_m = EIhog_m : IEM_.EIhog_noshear = EIhog_noshear : IEM_.EIsag = EIsag : IEM_.FvRd = FvRd
                s1SLS = (Gk1a_sup + Qk1c)
                Call IEM_.main(SPAN_1, SPAN_2, SPAN_3, s1SLS, s1SLS, s1SLS, pSLS, pStart, pEnd, defl_sls, vset_sls, mset_sls)
                defC = Math.Abs(ec.get_minimum_of_array(defl_sls))
                defC = defC * 1000
        End Select
        '----------------------
        defC_excl = defC
        '----------------------
        Dim pd As Single
        Dim cond_span_ratio As Boolean = False
        ' Example: Slab.h 150 with defC 12 gives 0.08, under 10%. With leff 3.0, cdLnP 180 and
        ' cdLAnP 20, the limit is min(16.7, 20) = 16.7, so no rerun happens unless the version is
        ' BriveZa. defC 18 gives 0.12 and does trigger the rerun.
        If defC / Slab.h < 10 / 100.0# Then
            cond_span_ratio = True
        Else
            cond_span_ratio = False
        End If
        Dim cond_defC_span_ratio As Boolean = False
        If defC < Math.Min(((leff * 1000) / lLoad.cdLnP), lLoad.cdLAnP) Then
            cond_defC_span_ratio = True
        Else
            cond_defC_span_ratio = False
        End If
        '----------------------
        Dim load2span As Double, load3span As Double
        ' (Not A) Or (A And Not B) reduces to Not (A And B). The ponding rerun is skipped only
        ' when the deflection is under both 10% of the slab depth and the span limit. It is never
        ' skipped for version BriveZa.
        If (Not cond_span_ratio) Or _
            (cond_span_ratio And Not cond_defC_span_ratio) Or _
            version = curVersion_index.BriveZa Then
            '----------------------
            ' in here, calculate the deflection including the damming if the ponding
            Call calcLoads_ponding(rho_concrete, defC, Qk1c / 1000.0#, load_concrete_incl_ponding, load_ponding_component)
            ' Qk1c is divided by 1000 for the ponding formula, and the ponding-inclusive result is
            ' multiplied back to N. This larger Qk1c also feeds every ULS pattern below.
            Qk1c = load_concrete_incl_ponding * 1000
            isPondingApplied = True
            Select Case nospans
                Case 1
                    Call bb.calcForces_brimelix_unpropped_simply_supported_span(leff, nospans, deck_em * 10 ^ 9, deck_ix / 10 ^ 12, 1.0, 1.0, _
                                                                              Gk1a_sup, Qk1a, Qk1b, Qk1c, _
                                                                              bm1, bm2, reac1, reac2, defC)
                    ' The rerun repeats the first deflection run with the larger concrete load.
                    ' defC_excl keeps the value from before ponding.
                    defC = defC * 1000
                Case 2
                    load2span = (Gk1a_sup + Qk1c)
                    Call IEM_.main(0, SPAN_1, SPAN_2, 0, load2span, load2span, pULS, pStart, pEnd, defl_sls, vset_sls, mset_sls)
                    defC = Math.Abs(ec.get_minimum_of_array(defl_sls))
                    defC = defC * 1000
                Case Else
                    load3span = (Gk1a_sup + Qk1c)
                    Call IEM_.main(SPAN_1, SPAN_2, SPAN_3, load3span, load3span, load3span, pULS, pStart, pEnd, defl_sls, vset_sls, mset_sls)
                    defC = Math.Abs(ec.get_minimum_of_array(defl_sls))
                    defC = defC * 1000
            End Select
        End If
        '----------------------
        Dim defTmp As Double
        Dim Map_1 As Double, Man_1 As Double, VaM_1 As Double, Va_1 As Double, Ra_1 As Double, xmPindx_1 As Double, xmP_1 As Double, _
            ManW_1 As Double, VaW_1 As Double, RaW_1 As Double, VaMW_1 As Double, ManSLS_1 As Double, VaSLS_1 As Double
        Dim Map_2 As Double, Man_2 As Double, VaM_2 As Double, Va_2 As Double, Ra_2 As Double, xmPindx_2 As Double, xmP_2 As Double, _
            ManW_2 As Double, VaW_2 As Double, RaW_2 As Double, VaMW_2 As Double, ManSLS_2 As Double, VaSLS_2 As Double
        Dim Map_3 As Double, Man_3 As Double, VaM_3 As Double, Va_3 As Double, Ra_3 As Double, xmPindx_3 As Double, xmP_3 As Double, _
            ManW_3 As Double, VaW_3 As Double, RaW_3 As Double, VaMW_3 As Double, ManSLS_3 As Double, VaSLS_3 As Double
        Dim Map_4 As Double, Man_4 As Double, VaM_4 As Double, Va_4 As Double, Ra_4 As Double, xmPindx_4 As Double, xmP_4 As Double, _
            ManW_4 As Double, VaW_4 As Double, RaW_4 As Double, VaMW_4 As Double, ManSLS_4 As Double, VaSLS_4 As Double
        Dim Map_5 As Double, Man_5 As Double, VaM_5 As Double, Va_5 As Double, Ra_5 As Double, xmPindx_5 As Double, xmP_5 As Double, _
            ManW_5 As Double, VaW_5 As Double, RaW_5 As Double, VaMW_5 As Double, ManSLS_5 As Double, VaSLS_5 As Double
        '
        If nospans = 1 Then
            ' Single-span ULS uses gamma_G and gamma_Q. The larger of the two moments and of the
            ' two reactions become Map and RLP in kN, and the other outputs stay as passed in.
            Call bb.calcForces_brimelix_unpropped_simply_supported_span(leff, nospans, deck_em * 10 ^ 9, deck_ix / 10 ^ 12, gamma_G, gamma_Q, _
                                                                      Gk1a_sup, Qk1a, Qk1b, Qk1c, _
                                                                      bm1, bm2, reac1, reac2, defTmp)
            Map = Math.Max(bm1, bm2) / 1000 : RLP = Math.Max(reac1, reac2) / 1000   'kN
        ElseIf nospans >= 2 Then
            Dim tmp_arr(0 To 4) As Double
            '
            s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s2ULS = (gamma_G * Gk1a_sup)
            s3ULS = (gamma_G * Gk1a_sup)
            pULS = (gamma_Q * Qk1a)
            s1SLS = (Gk1a_sup + Qk1b + Qk1c)
            s2SLS = Gk1a_sup
            s3SLS = Gk1a_sup
            pSLS = Qk1a
            If SPAN_1 > 3 Then
                pStart = (SPAN_1 * 0.5) - 1.5 : pEnd = (SPAN_1 * 0.5) + 1.5
            Else
                pStart = 0 : pEnd = SPAN_1
            End If
            'both
            If nospans = 2 Then
                IEM_double_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_1, Man:=Man_1, VaM:=VaM_1, Va:=Va_1, Ra:=Ra_1, xmPindx:=xmPindx_1, xmP:=xmP_1, _
                                ManW:=ManW_1, VaW:=VaW_1, RaW:=RaW_1, VaMW:=VaMW_1, _
                                ManSLS:=ManSLS_1, VaSLS:=VaSLS_1, _
                                version:=version)
            Else
                IEM_triple_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, SPAN3:=SPAN_3, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, span3loadULS:=s3ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, span3loadSLS:=s3SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_1, Man:=Man_1, VaM:=VaM_1, Va:=Va_1, Ra:=Ra_1, xmPindx:=xmPindx_1, xmP:=xmP_1, _
                                ManW:=ManW_1, VaW:=VaW_1, RaW:=RaW_1, VaMW:=VaMW_1, _
                                ManSLS:=ManSLS_1, VaSLS:=VaSLS_1, _
                                version:=version)
            End If
            ' The pd from each pattern is kept so the largest can be reported as pd_max.
            tmp_arr(0) = pd
            '
            s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s2ULS = (gamma_G * Gk1a_sup)
            s3ULS = (gamma_G * Gk1a_sup)
            pULS = (gamma_Q * Qk1a)
            s1SLS = (Gk1a_sup + Qk1b + Qk1c)
            s2SLS = Gk1a_sup
            s3SLS = Gk1a_sup
            pSLS = Qk1a
            If SPAN_1 > 3 Then
                pStart = SPAN_1 - 3 : pEnd = SPAN_1
            Else
                pStart = 0 : pEnd = SPAN_1
            End If
            If nospans = 2 Then
                'm1
                IEM_double_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_2, Man:=Man_2, VaM:=VaM_2, Va:=Va_2, Ra:=Ra_2, xmPindx:=xmPindx_2, xmP:=xmP_2, _
                                ManW:=ManW_2, VaW:=VaW_2, RaW:=RaW_2, VaMW:=VaMW_2, _
                                ManSLS:=ManSLS_2, VaSLS:=VaSLS_2, _
                                version:=version)
            Else
                'm1
                IEM_triple_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, SPAN3:=SPAN_3, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, span3loadULS:=s3ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, span3loadSLS:=s3SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_2, Man:=Man_2, VaM:=VaM_2, Va:=Va_2, Ra:=Ra_2, xmPindx:=xmPindx_2, xmP:=xmP_2, _
                                ManW:=ManW_2, VaW:=VaW_2, RaW:=RaW_2, VaMW:=VaMW_2, _
                                ManSLS:=ManSLS_2, VaSLS:=VaSLS_2, _
                                version:=version)
            End If
            tmp_arr(1) = pd
            '
            s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s2ULS = (gamma_G * Gk1a_sup)
            s3ULS = (gamma_G * Gk1a_sup)
            pULS = (gamma_Q * Qk1a)
            s1SLS = (Gk1a_sup + Qk1b + Qk1c)
            s2SLS = Gk1a_sup
            s3SLS = Gk1a_sup
            pSLS = Qk1a
            If SPAN_1 > 3 Then
                pStart = 0 : pEnd = 3
            Else
                pStart = 0 : pEnd = SPAN_1
            End If
            If nospans = 2 Then
                'm2
                IEM_double_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_3, Man:=Man_3, VaM:=VaM_3, Va:=Va_3, Ra:=Ra_3, xmPindx:=xmPindx_3, xmP:=xmP_3, _
                                ManW:=ManW_3, VaW:=VaW_3, RaW:=RaW_3, VaMW:=VaMW_3, _
                                ManSLS:=ManSLS_3, VaSLS:=VaSLS_3, _
                                version:=version)
            Else
                'm2
                IEM_triple_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, SPAN3:=SPAN_3, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, span3loadULS:=s3ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, span3loadSLS:=s3SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_3, Man:=Man_3, VaM:=VaM_3, Va:=Va_3, Ra:=Ra_3, xmPindx:=xmPindx_3, xmP:=xmP_3, _
                                ManW:=ManW_3, VaW:=VaW_3, RaW:=RaW_3, VaMW:=VaMW_3, _
                                ManSLS:=ManSLS_3, VaSLS:=VaSLS_3, _
                                version:=version)
            End If
            tmp_arr(2) = pd
            '
            s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s2ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s3ULS = (gamma_G * Gk1a_sup)
            pULS = (gamma_Q * Qk1a)
            s1SLS = (Gk1a_sup + Qk1b + Qk1c)
            s2SLS = (Gk1a_sup + Qk1b + Qk1c)
            s3SLS = Gk1a_sup
            pSLS = Qk1a
            If SPAN_1 >= 1.5 And SPAN_2 >= 1.5 Then
                pStart = SPAN_1 - 1.5 : pEnd = SPAN_1 + 1.5
            ElseIf SPAN_1 <= 1.5 And SPAN_2 >= 1.5 Then
                pStart = 0.0# : pEnd = SPAN_1 + 1.5
            ElseIf SPAN_1 >= 1.5 And SPAN_2 <= 1.5 Then
                pStart = SPAN_1 - 1.5 : pEnd = SPAN_1 + SPAN_2
            ElseIf SPAN_1 < 1.5 And SPAN_2 < 1.5 Then
                pStart = 0.0# : pEnd = SPAN_1 + SPAN_2
            End If
            If nospans = 2 Then
                'm3
                IEM_double_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_4, Man:=Man_4, VaM:=VaM_4, Va:=Va_4, Ra:=Ra_4, xmPindx:=xmPindx_4, xmP:=xmP_4, _
                                ManW:=ManW_4, VaW:=VaW_4, RaW:=RaW_4, VaMW:=VaMW_4, _
                                ManSLS:=ManSLS_4, VaSLS:=VaSLS_4, _
                                version:=version)
            Else
                'm3
                IEM_triple_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, SPAN3:=SPAN_3, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, span3loadULS:=s3ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, span3loadSLS:=s3SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_4, Man:=Man_4, VaM:=VaM_4, Va:=Va_4, Ra:=Ra_4, xmPindx:=xmPindx_4, xmP:=xmP_4, _
                                ManW:=ManW_4, VaW:=VaW_4, RaW:=RaW_4, VaMW:=VaMW_4, _
                                ManSLS:=ManSLS_4, VaSLS:=VaSLS_4, _
                                version:=version)
            End If
            tmp_arr(3) = pd
            '
            s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s2ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
            s3ULS = (gamma_G * Gk1a_sup)
            pULS = (gamma_Q * Qk1a)
            s1SLS = (Gk1a_sup + Qk1b + Qk1c)
            s2SLS = (Gk1a_sup + Qk1b + Qk1c)
            s3SLS = Gk1a_sup
            pSLS = Qk1a
            If SPAN_1 > 3 Then
                pStart = (SPAN_1 * 0.5) - 1.5 : pEnd = (SPAN_1 * 0.5) + 1.5
            Else
                pStart = 0 : pEnd = SPAN_1
            End If
            If nospans = 2 Then
                'm4
                IEM_double_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_5, Man:=Man_5, VaM:=VaM_5, Va:=Va_5, Ra:=Ra_5, xmPindx:=xmPindx_5, xmP:=xmP_5, _
                                ManW:=ManW_5, VaW:=VaW_5, RaW:=RaW_5, VaMW:=VaMW_5, _
                                ManSLS:=ManSLS_5, VaSLS:=VaSLS_5, _
                                version:=version)
            Else
                'm4
                IEM_triple_span(SPAN1:=SPAN_1, SPAN2:=SPAN_2, SPAN3:=SPAN_3, _
                                span1loadULS:=s1ULS, span2loadULS:=s2ULS, span3loadULS:=s3ULS, patchloadULS:=pULS, _
                                span1loadSLS:=s1SLS, span2loadSLS:=s2SLS, span3loadSLS:=s3SLS, patchloadSLS:=pSLS, _
                                patchloadstart:=pStart, patchloadend:=pEnd, _
                                loc_pdlim:=loc_pdlim, pd:=pd, _
                                EIhog_k:=EIhog_k, EIhog_m:=EIhog_m, EIhog_noshear:=EIhog_noshear, _
                                EIsag:=EIsag, FvRd:=FvRd, _
                                deck_prop:=deck_prop, leff:=leff, Mr:=Mr, _
                                Map:=Map_5, Man:=Man_5, VaM:=VaM_5, Va:=Va_5, Ra:=Ra_5, xmPindx:=xmPindx_5, xmP:=xmP_5, _
                                ManW:=ManW_5, VaW:=VaW_5, RaW:=RaW_5, VaMW:=VaMW_5, _
                                ManSLS:=ManSLS_5, VaSLS:=VaSLS_5, _
                                version:=version)
            End If
            tmp_arr(4) = pd
            '
            '
            Array.Sort(tmp_arr)
            ' The ascending sort puts the largest pd in the last slot.
            pd_max = tmp_arr(4)
            ' Merges the five patterns into envelope values; the signed results are converted
            ' below.
            IEM_evaluate_envelope_forces(Map1:=Map_1, Man1:=Man_1, ManW1:=ManW_1, Va1:=Va_1, VaM1:=VaM_1, VaW1:=VaW_1, Ra1:=Ra_1, xmP1:=xmP_1, RaW1:=RaW_1, VaMW1:=VaMW_1, ManSLS1:=ManSLS_1, VaSLS1:=VaSLS_1, _
                                         Map2:=Map_2, Man2:=Man_2, ManW2:=ManW_2, Va2:=Va_2, VaM2:=VaM_2, VaW2:=VaW_2, Ra2:=Ra_2, xmP2:=xmP_2, RaW2:=RaW_2, VaMW2:=VaMW_2, ManSLS2:=ManSLS_2, VaSLS2:=VaSLS_2, _
                                         Map3:=Map_3, Man3:=Man_3, ManW3:=ManW_3, Va3:=Va_3, VaM3:=VaM_3, VaW3:=VaW_3, Ra3:=Ra_3, xmP3:=xmP_3, RaW3:=RaW_3, VaMW3:=VaMW_3, ManSLS3:=ManSLS_3, VaSLS3:=VaSLS_3, _
                                         Map4:=Map_4, Man4:=Man_4, ManW4:=ManW_4, Va4:=Va_4, VaM4:=VaM_4, VaW4:=VaW_4, Ra4:=Ra_4, xmP4:=xmP_4, RaW4:=RaW_4, VaMW4:=VaMW_4, ManSLS4:=ManSLS_4, VaSLS4:=VaSLS_4, _
                                         Map5:=Map_5, Man5:=Man_5, ManW5:=ManW_5, Va5:=Va_5, VaM5:=VaM_5, VaW5:=VaW_5, Ra5:=Ra_5, xmP5:=xmP_5, RaW5:=RaW_5, VaMW5:=VaMW_5, ManSLS5:=ManSLS_5, VaSLS5:=VaSLS_5, _
                                         Map:=Map, RLP:=RLP, xmP:=xmP, _
                                         ManW:=ManW, _
                                         Mapn:=Mapn, RLM:=RLM, VaW:=VaW, VaMW:=VaMW, _
                                         VaWMaxReac:=VaWMaxReac, ManWMaxReac:=ManWMaxReac, _
                                         VaMWMaxReac:=VaMWMaxReac, VaMMaxOverallShear:=VaMMaxOverallShear, _
                                         VAMWMaxIntermShear:=VAMWMaxIntermShear, ManWMaxIntermShear:=ManWMaxIntermShear, _
                                         ManSLS:=ManSLS, VaSLSMaxHog:=VaSLSMaxHog, VaSLS:=VaSLS, ManSLSMaxReac:=ManSLSMaxReac, _
                                         Rmax:=Rmax _
                                         )
            ' Every envelope output becomes its magnitude divided by 1000, so signs are dropped
            ' from here on.
            Map = Math.Abs(Map) / 1000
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
            ' Extra run for unequal double spans: span 1 takes the factored load and span 2 only
            ' the unfactored Gk1a_sup, with the pattern 1 patch. The second-to-last shear entry is
            ' kept only when negative, otherwise 0, and divided by 1000 keeping its sign.
            If is_prop_adj_approch_req Then
                s1ULS = (gamma_G * Gk1a_sup) + (gamma_Q * (Qk1b + Qk1c))
                s2ULS = Gk1a_sup
                pULS = (gamma_Q * Qk1a)
                If SPAN_1 > 3 Then
                    pStart = (SPAN_1 * 0.5) - 1.5 : pEnd = (SPAN_1 * 0.5) + 1.5
                Else
                    pStart = 0 : pEnd = SPAN_1
                End If
                Call IEM_.main(0, SPAN_1, SPAN_2, 0, s1ULS, s2ULS, pULS, pStart, pEnd, defl_sls, vset_sls, mset_sls)
                Dim indx_rc As Integer = vset_sls.Length - 2
                If vset_sls(indx_rc) < 0 Then RcUP = vset_sls(indx_rc) Else RcUP = 0
                RcUP = RcUP / 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one two-span load pattern on a fresh solver. The ULS run gives Map (the smallest entry
    ''' in positions 501 to 1000 of the moment array), Man, VaM, Va, Ra and xmP. RedistributeBM then
    ''' fills ManW, VaW, pd, RaW and VaMW, and an SLS run at the same patch gives ManSLS and VaSLS
    ''' from the same positions.
    ''' </summary>
    Public Sub IEM_double_span(ByVal SPAN1 As Double, ByVal SPAN2 As Double, _
                               ByVal span1loadULS As Double, ByVal span2loadULS As Double, ByVal patchloadULS As Double, _
                               ByVal span1loadSLS As Double, ByVal span2loadSLS As Double, ByVal patchloadSLS As Double, _
                               ByVal patchloadstart As Double, _
                               ByVal patchloadend As Double, _
                               ByVal loc_pdlim As Single, _
                               ByRef pd As Single, _
                               ByVal EIhog_k As Double, ByVal EIhog_m As Double, ByVal EIhog_noshear As Double, _
                               ByVal EIsag As Double, _
                               ByVal FvRd As Double, _
                               ByVal deck_prop As Integer, _
                               ByVal leff As Double, ByVal Mr As Double, _
                               ByRef Map As Double, ByRef Man As Double, ByRef VaM As Double, _
                               ByRef Va As Double, ByRef Ra As Double, ByRef xmPindx As Integer, ByRef xmP As Double, _
                               ByRef ManW As Double, ByRef VaW As Double, ByRef RaW As Double, _
                               ByRef VaMW As Double, _
                               ByRef ManSLS As Double, ByRef VaSLS As Double, ByVal version As curVersion_index _
                               )
        ' Rb/Ra for slab only i.e. is Rb - Rc1
        ' EIhog value is the same for hog1 and hog2m
        '
        Dim defl_sls As Double() = Nothing, vset_sls As Double() = Nothing, mset_sls As Double() = Nothing
        Dim IEM_ As New lorvara_IEM_method(), ec As New lorvara_cls_utils
        IEM_.EIhog_k = EIhog_k : IEM_.EIhog_m = EIhog_m : IEM_.EIhog_noshear = EIhog_noshear : IEM_.EIsag = EIsag : IEM_.FvRd = FvRd
        Call IEM_.main(0, SPAN1, SPAN2, 0, _
                       span1loadULS, _
                       span2loadULS, _
                       patchloadULS, _
                       patchloadstart, _
                       patchloadend, _
                       defl_sls, vset_sls, mset_sls)
        ' Map keeps its sign. RedistributeBM receives the magnitudes of Map, Man and Va but Ra and
        ' VaM as computed.
        Map = ec.get_minimum_of_array(mset_sls, 501, 1000) 'm2
        Man = mset_sls(1001)
        VaM = Math.Max(Math.Abs(vset_sls(1000)), Math.Abs(vset_sls(1001)))
        ' Va sums the magnitudes at positions 1000 and 1001, while VaM takes the larger one; −12
        ' and 9 give Va 21 and VaM 12.
        Va = Math.Abs(vset_sls(1000)) + Math.Abs(vset_sls(1001))
        Ra = Math.Abs(vset_sls(501))
        ' xmPindx is the first position equal to Map, and indexing the solver object with it gives
        ' xmP.
        xmPindx = Array.IndexOf(mset_sls, Map)
        xmP = IEM_(xmPindx)
        '
        Call RedistributeBM(deck_prop, loc_pdlim, leff, _
                            Mr, _
                            Math.Abs(Map), Math.Abs(Man), Math.Abs(Va), Ra, VaM, _
                            ManW, VaW, pd, RaW, VaMW)
        ''To be used in SLS
        ''Hog1
        Call IEM_.main(0, SPAN1, SPAN2, 0, _
                       span1loadSLS, _
                       span2loadSLS, _
                       patchloadSLS, _
                       patchloadstart, _
                       patchloadend, _
                       defl_sls, vset_sls, mset_sls)
        ' The SLS run overwrites the arrays, so every ULS value has to be read before it.
        ManSLS = mset_sls(1001)
        VaSLS = Math.Abs(vset_sls(1000)) + Math.Abs(vset_sls(1001))
    End Sub
    '
    Public Sub IEM_triple_span(ByVal SPAN1 As Double, ByVal SPAN2 As Double, ByVal SPAN3 As Double, _
                               ByVal span1loadULS As Double, ByVal span2loadULS As Double, ByVal span3loadULS As Double, ByVal patchloadULS As Double, _
                               ByVal span1loadSLS As Double, ByVal span2loadSLS As Double, ByVal span3loadSLS As Double, ByVal patchloadSLS As Double, _
                               ByVal patchloadstart As Double, _
                               ByVal patchloadend As Double, _
                               ByVal loc_pdlim As Single, _
                               ByRef pd As Single, _
                               ByVal EIhog_k As Double, ByVal EIhog_m As Double, ByVal EIhog_noshear As Double, _
                               ByVal EIsag As Double, _
                               ByVal FvRd As Double, _
                               ByVal deck_prop As Integer, _
                               ByVal leff As Double, ByVal Mr As Double, _
                               ByRef Map As Double, ByRef Man As Double, ByRef VaM As Double, _
                               ByRef Va As Double, ByRef Ra As Double, ByRef xmPindx As Integer, ByRef xmP As Double, _
                               ByRef ManW As Double, ByRef VaW As Double, ByRef RaW As Double, _
                               ByRef VaMW As Double, _
                               ByRef ManSLS As Double, ByRef VaSLS As Double, ByVal version As curVersion_index _
                               )
        '
        'with g as Gk1b, Gk2, Gk3
        ' EIhog value is the same for hog1 and hog2
        '
        Dim defl_sls As Double() = Nothing, vset_sls As Double() = Nothing, mset_sls As Double() = Nothing
        ' Three-span counterpart of IEM_double_span. Span lengths are passed directly, Map is the
        ' smallest moment in positions 0 to 501, and Man, VaM and Va come from positions 500 and
        ' 501. Ra is the signed shear at position 1 rather than a magnitude.
        Dim IEM_ As New lorvara_IEM_method(), ec As New lorvara_cls_utils
        IEM_.EIhog_k = EIhog_k : IEM_.EIhog_m = EIhog_m : IEM_.EIhog_noshear = EIhog_noshear : IEM_.EIsag = EIsag : IEM_.FvRd = FvRd
        Call IEM_.main(SPAN1, SPAN2, SPAN3, _
                       span1loadULS, span2loadULS, span3loadULS, patchloadULS, _
                       patchloadstart, patchloadend, defl_sls, vset_sls, mset_sls)
        Map = ec.get_minimum_of_array(mset_sls, 0, 501) 'm2
        Man = mset_sls(501)
        VaM = Math.Max(Math.Abs(vset_sls(500)), Math.Abs(vset_sls(501)))
        Va = Math.Abs(vset_sls(500)) + Math.Abs(vset_sls(501))
        Ra = vset_sls(1)
        xmPindx = Array.IndexOf(mset_sls, Map)
        xmP = IEM_(xmPindx)
        '
        Call RedistributeBM(deck_prop, loc_pdlim, leff, _
                            Mr, Math.Abs(Map), Math.Abs(Man), Math.Abs(Va), Ra, VaM, _
                            ManW, VaW, pd, RaW, VaMW)
        ''To be used in SLS
        ''Hog1
        Call IEM_.main(SPAN1, SPAN2, SPAN3, _
                       span1loadSLS, _
                       span2loadSLS, _
                       span3loadSLS, _
                       patchloadSLS, _
                       patchloadstart, _
                       patchloadend, _
                       defl_sls, vset_sls, mset_sls)
        ' SLS follow-up read at positions 500 and 501, after the ULS values have been taken.
        ManSLS = mset_sls(501)
        VaSLS = Math.Abs(vset_sls(500)) + Math.Abs(vset_sls(501))
    End Sub

    ''' <summary>
    ''' Picks envelope values across the five patterns. MIN5 and MAX5 return the extreme value and
    ''' set ipos to its pattern, and each If chain copies companion values from that pattern. Every
    ''' call overwrites ipos, so each chain follows the call just before it.
    ''' </summary>
    Public Sub IEM_evaluate_envelope_forces(ByVal Map1 As Double, ByVal Man1 As Double, ByVal ManW1 As Double, ByVal Va1 As Double, ByVal VaM1 As Double, ByVal VaW1 As Double, ByVal Ra1 As Double, ByVal xmP1 As Double, ByVal RaW1 As Double, ByVal VaMW1 As Double, ByVal ManSLS1 As Double, ByVal VaSLS1 As Double, _
                                            ByVal Map2 As Double, ByVal Man2 As Double, ByVal ManW2 As Double, ByVal Va2 As Double, ByVal VaM2 As Double, ByVal VaW2 As Double, ByVal Ra2 As Double, ByVal xmP2 As Double, ByVal RaW2 As Double, ByVal VaMW2 As Double, ByVal ManSLS2 As Double, ByVal VaSLS2 As Double, _
                                            ByVal Map3 As Double, ByVal Man3 As Double, ByVal ManW3 As Double, ByVal Va3 As Double, ByVal VaM3 As Double, ByVal VaW3 As Double, ByVal Ra3 As Double, ByVal xmP3 As Double, ByVal RaW3 As Double, ByVal VaMW3 As Double, ByVal ManSLS3 As Double, ByVal VaSLS3 As Double, _
                                            ByVal Map4 As Double, ByVal Man4 As Double, ByVal ManW4 As Double, ByVal Va4 As Double, ByVal VaM4 As Double, ByVal VaW4 As Double, ByVal Ra4 As Double, ByVal xmP4 As Double, ByVal RaW4 As Double, ByVal VaMW4 As Double, ByVal ManSLS4 As Double, ByVal VaSLS4 As Double, _
                                            ByVal Map5 As Double, ByVal Man5 As Double, ByVal ManW5 As Double, ByVal Va5 As Double, ByVal VaM5 As Double, ByVal VaW5 As Double, ByVal Ra5 As Double, ByVal xmP5 As Double, ByVal RaW5 As Double, ByVal VaMW5 As Double, ByVal ManSLS5 As Double, ByVal VaSLS5 As Double, _
                                            ByRef Map As Double, ByRef RLP As Double, ByRef xmP As Double, _
                                            ByRef ManW As Double, ByRef Mapn As Double, ByRef RLM As Double, ByRef VaW As Double, ByRef VaMW As Double, _
                                            ByRef VaWMaxReac As Double, ByRef ManWMaxReac As Double, ByRef VaMWMaxReac As Double, _
                                            ByRef VaMMaxOverallShear As Double, ByRef VAMWMaxIntermShear As Double, ByRef ManWMaxIntermShear As Double, _
                                            ByRef ManSLS As Double, ByRef VaSLSMaxHog As Double, ByRef VaSLS As Double, ByRef ManSLSMaxReac As Double, ByRef Rmax As Double)
        Dim ec As New lorvara_cls_utils
        Dim ipos As Integer
        ' Map is the smallest signed Map, and RLP and xmP come from the same pattern.
        Map = ec.MIN5(ipos, Map1, Map2, Map3, Map4, Map5)
        If ipos = 1 Then
            RLP = Ra1
            xmP = xmP1
        ElseIf ipos = 2 Then
            RLP = Ra2
            xmP = xmP2
        ElseIf ipos = 3 Then
            RLP = Ra3
            xmP = xmP3
        ElseIf ipos = 4 Then
            RLP = Ra4
            xmP = xmP4
        ElseIf ipos = 5 Then
            RLP = Ra5
            xmP = xmP5
        End If
        ' Rmax is the largest Ra; its ipos is replaced by the next call before any chain uses it.
        Rmax = ec.MAX5(ipos, Ra1, Ra2, Ra3, Ra4, Ra5)
        ' ManW is the largest redistributed moment, and Mapn, RLM, VaW and VaMW come from that
        ' pattern. ManW values of 10, 14, 12, 9 and 11 select pattern 2.
        ManW = ec.MAX5(ipos, ManW1, ManW2, ManW3, ManW4, ManW5)
        If ipos = 1 Then
            Mapn = Map1
            RLM = RaW1
            VaW = VaW1
            VaMW = VaMW1
        ElseIf ipos = 2 Then
            Mapn = Map2
            RLM = RaW2
            VaW = VaW2
            VaMW = VaMW2
        ElseIf ipos = 3 Then
            Mapn = Map3
            RLM = RaW3
            VaW = VaW3
            VaMW = VaMW3
        ElseIf ipos = 4 Then
            Mapn = Map4
            RLM = RaW4
            VaW = VaW4
            VaMW = VaMW4
        ElseIf ipos = 5 Then
            Mapn = Map5
            RLM = RaW5
            VaW = VaW5
            VaMW = VaMW5
        End If
        ' VaWMaxReac is the largest VaW, and ManWMaxReac and VaMWMaxReac come from its pattern.
        VaWMaxReac = ec.MAX5(ipos, VaW1, VaW2, VaW3, VaW4, VaW5)
        If ipos = 1 Then
            ManWMaxReac = ManW1
            VaMWMaxReac = VaMW1
        ElseIf ipos = 2 Then
            ManWMaxReac = ManW2
            VaMWMaxReac = VaMW2
        ElseIf ipos = 3 Then
            ManWMaxReac = ManW3
            VaMWMaxReac = VaMW3
        ElseIf ipos = 4 Then
            ManWMaxReac = ManW4
            VaMWMaxReac = VaMW4
        ElseIf ipos = 5 Then
            ManWMaxReac = ManW5
            VaMWMaxReac = VaMW5
        End If
        ' Overall shear is the larger of the biggest VaM and the biggest reaction magnitude. The
        ' second MAX5 resets ipos, but only the next MAX5's position is used.
        VaMMaxOverallShear = ec.MAX5(ipos, VaM1, VaM2, VaM3, VaM4, VaM5)
        VaMMaxOverallShear = Math.Max(VaMMaxOverallShear, ec.MAX5(ipos, Math.Abs(Ra1), Math.Abs(Ra2), Math.Abs(Ra3), Math.Abs(Ra4), Math.Abs(Ra5)))
        ' ManWMaxIntermShear comes from the pattern with the largest VaMW.
        VAMWMaxIntermShear = ec.MAX5(ipos, VaMW1, VaMW2, VaMW3, VaMW4, VaMW5)
        If ipos = 1 Then
            ManWMaxIntermShear = ManW1
        ElseIf ipos = 2 Then
            ManWMaxIntermShear = ManW2
        ElseIf ipos = 3 Then
            ManWMaxIntermShear = ManW3
        ElseIf ipos = 4 Then
            ManWMaxIntermShear = ManW4
        ElseIf ipos = 5 Then
            ManWMaxIntermShear = ManW5
        End If
        ' ManSLS is the largest SLS moment, and VaSLSMaxHog is the SLS shear of that same pattern.
        ManSLS = ec.MAX5(ipos, ManSLS1, ManSLS2, ManSLS3, ManSLS4, ManSLS5)
        If ipos = 1 Then
            VaSLSMaxHog = VaSLS1
        ElseIf ipos = 2 Then
            VaSLSMaxHog = VaSLS2
        ElseIf ipos = 3 Then
            VaSLSMaxHog = VaSLS3
        ElseIf ipos = 4 Then
            VaSLSMaxHog = VaSLS4
        ElseIf ipos = 5 Then
            VaSLSMaxHog = VaSLS5
        End If
        ' VaSLS is the largest SLS shear, and ManSLSMaxReac comes from the pattern that gave it.
        VaSLS = ec.MAX5(ipos, VaSLS1, VaSLS2, VaSLS3, VaSLS4, VaSLS5)
        If ipos = 1 Then
            ManSLSMaxReac = ManSLS1
        ElseIf ipos = 2 Then
            ManSLSMaxReac = ManSLS2
        ElseIf ipos = 3 Then
            ManSLSMaxReac = ManSLS3
        ElseIf ipos = 4 Then
            ManSLSMaxReac = ManSLS4
        ElseIf ipos = 5 Then
            ManSLSMaxReac = ManSLS5
        End If
    End Sub

    End Module
