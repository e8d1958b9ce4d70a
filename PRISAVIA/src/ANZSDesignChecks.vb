' Runs the strength, serviceability and fire checks for a composite slab on profiled steel
' decking, for the construction stage (conStage = 1) and for the later composite stage. Each check
' reads the shared Deck, Slab, Bar, Mesh, CS, NS and lLoad records and scales their values by
' powers of ten into the units the section checker takes. It then hands them to an
' ANZS_slab_section_check object or an ANZSController routine and stores the returned utilisation
' in its own ufs field. Each check also raises a running maximum: ufs.cs for construction checks,
' ufs.ns for composite strength, ufs.def for deflection and vibration, and ufs.Fire for fire. Some
' checks feed others through these records. The composite branch of chkBM fills NS.Va1_EC,
' NS.Va2_EC, NS.Lv1_EC, NS.Lv2_EC and NS.udlT for chkShearBond, chkV and chkPunchShear.
' chkWebCrush sets Deck.Pw and construction-stage chkV sets Deck.Vr, both of which Au_ploadcheck
' reads, so each producer has to run before its readers.
Imports MB.Tools

Module ANZSDesignChecks
    '#############################################################################################################
    'ANZS Design checks SUBROUTINES
    '#############################################################################################################

    Public Sub chkWebCrush(ByRef Fail As Boolean, ByRef strix As String)
        'Web Crushing Check Construction stage
        Dim ua, ub, uc, ud, ue, uf, ug, uh, ui, uj As Single, _
            a, b, c, d, f, g, h, i, j As Single
        Call calcGeomData(j, i, h, g, f)
        d = Deck.py
        c = Deck.t
        b = 2.5 * c
        a = Deck.Em * 1000

        Dim checker1 As New PRISAVIA.mibeFen.ANZS_slab_section_check
        ' Prop = 1 or more, web crushing sagging
        Dim i1 As Integer = (Deck.Prop + 1) * SpanType
        Dim Manw As Double = 0
        Dim ManwRed As Double = 0 'reduced moment shear interation at reduced location

        'reduced moment shear interation at reduced location
        Manw = Math.Abs(CS.VaMWMaxReac * 1000)
        ManwRed = Math.Abs(Math.Abs(CS.VaMWMaxReac * 1000) - Math.Abs(CS.VaWMaxReac * 1000))

        Dim RLP As Double = Double.NaN

        ' For load set 1 the applied concentrated force is the stored reaction CS.RLP. Every other
        ' set uses the shear at the maximum-reaction location. Both are converted to newtons.
        If i1 = 1 Then
            RLP = CS.RLP * 1000
        Else
            RLP = CS.VaWMaxReac * 1000
        End If

        ' The conversions below put lengths in metres, Deck.py in pascals via 1e6, and Deck.Em via
        ' 1e9. The checker expects everything in these units.
        Dim ri As Double = Deck.intRadius / 1000
        Dim tm As Double = Deck.t / 1000
        Dim wcc As Double = Deck.WCC * 1000
        Dim ds As Double = (Deck.h - Deck.t) / 1000
        Dim pym As Double = Deck.py * 1000000
        Dim Eact As Double = Deck.Em * 1000000000

        Dim spw As Double
        ' The bearing width for crushing is the support width for an unpropped deck and the prop
        ' width when props are present, in metres.
        If Deck.Prop = 0 Then
            spw = SupWidth / 1000
        Else
            spw = propWidth / 1000
        End If

        Dim flexV, Vr As Double
        Dim crushingOK As Boolean = False
        Dim crush_name As String = String.Empty
        Dim Papp_chk, Pcrh_chk As Double

        ' Le is half of (pitch − crest width + trough width) in metres. D_bw, the pitch less the
        ' crest, stays in millimetres.
        Dim Le As Double = (Deck.st - Deck.wcr + Deck.wtr) / 2 / 1000
        Dim D_bw As Double = Deck.st - Deck.wcr
        Dim th_web_crush_ang, w_pw, w_lh, w_lt As Double

        ' The web inclination comes from the web rise (h − t) over its horizontal run. If D_bw is
        ' narrower than the trough, the run is half the overlap (wtr − D_bw), where /2000 both
        ' halves and converts to metres. Otherwise the run is Le − wtr. For example, h 60, t 1, st
        ' 300, wcr 100 and wtr 150 give D_bw 200 and Le 0.175. The run is then 0.025 m against a
        ' rise of 0.059 m, so the angle is atan(2.36) ≈ 67°.
        If D_bw < Deck.wtr Then
            Dim ain2 As Double = (Deck.wtr - D_bw) / 2000
            th_web_crush_ang = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / ain2)
        Else
            th_web_crush_ang = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (Le - Deck.wtr / 1000))
        End If

        ' The angle is passed to the checker in degrees.
        th_web_crush_ang = th_web_crush_ang * 180 / Math.PI

        w_pw = Deck.Pw * 1000         'cl.13.1.3
        ' w_lh is one and a half web depths and w_lt is the pitch, both in metres.
        w_lh = 1.5 * (Deck.h - Deck.t) / 1000
        w_lt = Deck.st / 1000

        ' The checker returns two resistances (flexV, Vr) and two utilisations (Papp_chk,
        ' Pcrh_chk), and appends its working to strix.
        Call checker1.EC_CS_slab_crushing_crippling_buckling_resist_Cross_section(RLP, Manw, ManwRed, ri, tm, w_lt, w_lh, i1, wcc, w_pw, ds, th_web_crush_ang, spw, pym, Eact, _
                                                                      flexV, Vr, crushingOK, crush_name, Papp_chk, Pcrh_chk, strix)
        ' For load set 1 with a nonzero crushing value or prop width, the smaller of the two
        ' utilisations is kept together with its matching resistance. For example, Papp 0.8 and
        ' Pcrh 0.6 give ufs.cc = 0.6 and Pw = Vr/1000. Every other case always takes Papp_chk and
        ' flexV. CS.Pw and Deck.Pw are both overwritten in kN, and later checks read Deck.Pw.
        If i1 = 1 And (Deck.WCC <> 0 Or Deck.Pw <> 0) Then
            If Pcrh_chk < Papp_chk Then
                ufs.cc = Pcrh_chk
                CS.Pw = Vr / 1000 'ensures Pw is passed back to the main spreadsheet
                Deck.Pw = Vr / 1000
            Else
                ufs.cc = Papp_chk
                CS.Pw = flexV / 1000
                Deck.Pw = flexV / 1000
            End If
        Else
            ufs.cc = Papp_chk
            CS.Pw = flexV / 1000
            Deck.Pw = flexV / 1000
        End If        'end of changes 14 - 05 - 08
        ' Raises the construction-stage governing utilisation so that it never drops below this
        ' check's result.
        If ufs.cs < ufs.cc Then
            ufs.cs = ufs.cc
        End If
    End Sub

    Public Sub chkBM(ByRef Fail As Boolean, ByRef Ap As Single, ByRef dc As Single, ByRef ds As Single, ByRef dsd As Single, ByRef Abpm As Single, ByRef db As Single, ByRef z As Single, ByRef fc As Single, ByRef UF As Single, ByRef strix As String, ByRef slab_res1 As Aslab_member_check_base.pim_results_type, ByRef slab_res2 As Aslab_member_check_base.pim_results_type, Optional ByVal nospans As Integer = -1)
        Dim MrP, MrN, UFp, UFn, Ip, yp, dp As Single
        Dim ua, ub, uc, ud, ue As Single

        ' In construction, the sagging and hogging resistances are the deck values factored by
        ' phi_cs. Because these are Single values, a zero resistance gives an infinite ratio
        ' rather than an exception.
        If conStage = 1 Then
            'cf changed from MrSagging to MrPositive for approved method - 8.9.6 b) ii).
            MrP = CS.MrP * ANZsf.phi_cs

            'changed for both single and double span, probably for combined loadings in approved method
            MrN = CS.MrN * ANZsf.phi_cs
            UFp = CS.Map / MrP
            strix = strix + "***  CS, Check bending in critical flange due to positive moment" + vbLf
            strix = strix + "MrP        = " & MrP & vbLf
            strix = strix + "UFp        = " & UFp & vbLf
            ' Both branches divide the same CS.ManW by MrN, so UFn is the hogging ratio whether or
            ' not the two spans differ.
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And (Math.Abs(SPAN1 - SPAN2) > 0.01) Then
                UFn = CS.ManW / MrN
            Else
                UFn = CS.ManW / MrN
            End If
            ' UF, ufs.aaN and ufs.aaNResidual all receive the hogging ratio. ufs.aa keeps the
            ' larger of sagging and hogging, so UFp 0.7 with UFn 0.9 gives 0.9.
            UF = UFn
            ufs.aaP = UFp
            ufs.aaN = UF
            ufs.aaNResidual = UFn

            ufs.aa = Math.Max(UFp, UFn)
            If ufs.cs < ufs.aa Then
                ufs.cs = ufs.aa
            End If
        Else
            ' calcGeomData fills its outputs by position, here the area, second moment, centroid,
            ' ds and dp. dsd keeps ds unless the deep-deck override below replaces both.
            calcGeomData(Ap, Ip, yp, ds, dp)
            dsd = ds
            ' Deep decks override the steel area as Ape·t/1.21 and the depth as slab depth less
            ' 105 mm. For example, Slab.h 300 gives ds 195.
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                Ap = Deck.Ape * Deck.t / 1.21
                ds = Slab.h - 105
                dsd = ds
            End If
            ' db is the bar depth from the slab top. Slab.h 150 with Bar.yr 40 gives 110.
            Abpm = Bar.Apm
            db = Slab.h - Bar.yr
            Dim z_all As Double
            Dim RW_EC1 As Double = Double.NaN
            Dim roofPitch As Double
            Dim udlT As Single
            Dim xpl_Dbl, z_dbl, MrP_filt_Dbl, Asc_filt_Dbl As Double
            Dim ys_arr, uls_Dbl_arr, uds_Dbl_arr As ArrayList
            Dim chk_obj As New PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_utils


            ' runPIMethod analyses load combination EC_lc1 into slab_res1. The value returned in
            ' RW_EC1 is later stored as ufs.ff, so it serves as that combination's utilisation.
            ' udlT and roofPitch are also returned.
            Call ANZSController.runPIMethod(en_load_combination.EC_lc1, slab_res1, RW_EC1, ys_arr, uls_Dbl_arr, uds_Dbl_arr, udlT, roofPitch)

            z_all = RW_EC1

            NS.udlT_ec1 = udlT

            ' The design shear is the largest magnitude in V_des, taken as max(|min|, |max|). An
            ' array running from −12 to 9 gives 12.
            NS.Va1_EC = chk_obj.get_maximum_of_arrayList(slab_res1.V_des)
            NS.Va1_EC = Math.Max(Math.Abs(chk_obj.get_minimum_of_arrayList(slab_res1.V_des)), Math.Abs(NS.Va1_EC))

            ' The moment and section values below are read at UF_max_indx, the position where this
            ' combination's utilisation peaks.
            NS.Map1_EC = slab_res1.M_des(slab_res1.UF_max_indx)

            NS.Av1_EC = roofPitch   'If span > 12 m, span/4 should be used
            ' The shear span is the larger of |Av/Va| and a quarter of the effective span. With Av
            ' 30, Va 12 and Leff 6, that is max(2.5, 1.5) = 2.5. chkShearBond later reads Lv1_EC
            ' and Lv2_EC.
            NS.Lv1_EC = Math.Max(Math.Abs(NS.Av1_EC / NS.Va1_EC), Slab.Leff / 4)

            ' The plastic neutral axis and lever arm are scaled from metres to millimetres for
            ' reporting.
            xpl_Dbl = slab_res1.xpl(slab_res1.UF_max_indx) * 1000
            z_dbl = slab_res1.z(slab_res1.UF_max_indx) * 1000
            Asc_filt_Dbl = slab_res1.Ncf(slab_res1.UF_max_indx)
            MrP_filt_Dbl = slab_res1.M_plRd(slab_res1.UF_max_indx)
            '=====================================================================================================
            'dual spans
            Call ANZSController.runPIMethod(en_load_combination.EC_lc2, slab_res2, RW_EC1, ys_arr, uls_Dbl_arr, uds_Dbl_arr, udlT, roofPitch)

            ' The same outputs are collected for the second load combination, EC_lc2.
            Dim z_all_2 = RW_EC1
            NS.udlT_ec2 = udlT

            NS.Va2_EC = chk_obj.get_maximum_of_arrayList(slab_res2.V_des)
            NS.Va2_EC = Math.Max(Math.Abs(chk_obj.get_minimum_of_arrayList(slab_res2.V_des)), Math.Abs(NS.Va2_EC))

            NS.Map2_EC = slab_res2.M_des(slab_res2.UF_max_indx)

            NS.Av2_EC = roofPitch   'If span > 12 m, span/4 should be used
            NS.Lv2_EC = Math.Max(Math.Abs(NS.Av2_EC / NS.Va2_EC), Slab.Leff / 4)

            Dim xpl_Dbl2, z_dbl2, Mrp_filt_Dbl2, Asc_filt_Dbl2 As Double
            xpl_Dbl2 = slab_res2.xpl(slab_res2.UF_max_indx) * 1000
            z_dbl2 = slab_res2.z(slab_res2.UF_max_indx) * 1000
            Asc_filt_Dbl2 = slab_res2.Ncf(slab_res2.UF_max_indx)
            Mrp_filt_Dbl2 = slab_res2.M_plRd(slab_res2.UF_max_indx)

            ' The larger distributed total of the two combinations is kept for chkPunchShear.
            NS.udlT = Math.Max(NS.udlT_ec1, NS.udlT_ec2)

            ' Reporting values come from whichever combination has the larger utilisation, and a
            ' tie picks the second combination. ufs.ff then carries that utilisation into ufs.ns.
            If z_all > z_all_2 Then
                'choose EC1 results from slab_res1 to report
                NS.Map = NS.Map1_EC
                Deck.dc = xpl_Dbl
                Deck.z = z_dbl
                Deck.Fcon = Asc_filt_Dbl
                NS.MrP = MrP_filt_Dbl

                ufs.ff = z_all
            Else
                NS.Map = NS.Map2_EC
                Deck.dc = xpl_Dbl2
                Deck.z = z_dbl2
                Deck.Fcon = Asc_filt_Dbl2
                NS.MrP = Mrp_filt_Dbl2

                ufs.ff = z_all_2
            End If


            If ufs.ns < ufs.ff Then
                ufs.ns = ufs.ff
            End If

        End If
    End Sub
    Sub chkShearBond(ByRef Fail As Boolean, ByRef UF As Single, ByRef strix As String)
        'Obtained from sub static code
        Dim x, MbE, yp, ip, dp As Single
        Dim dc As Single
        Dim ua As Single
        Dim ub As Single
        Dim uc As Single
        Dim ud As Single
        Dim ue As Single

        ' Only the mk longitudinal-shear method is checked. Any other method sets ufs.gg to 0 and
        ' leaves ufs.ns untouched.
        If Deck.LongShearMeth = en_longShearMeth.mk Then   'correct as in code
            ' Arguments are filled by position, so the first output lands in dc and the fourth in
            ' dp. These become the steel area Ars and the depth lsa below.
            calcGeomData(dc, x, yp, dp, ip)
            Dim Ap As Single = Bar.Apm
            Dim ds As Single = Slab.h - Bar.yr
            Dim Vr, vbar, vstud As Single

            ' Deep decks replace the area with Ape·t/1.21 and the depth with slab depth less 105
            ' mm, matching chkBM.
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                dc = Deck.Ape * Deck.t / 1.21 ' change to 4.3.3.2 (b) SR -- 12.7.07

                dp = Slab.h - 105
            End If
            Dim L As Single   'span length
            L = Slab.Leff
            ' With no line loads and no point loads, the shear span defaults to a quarter of the
            ' effective span.
            If (NUMALL = 0) And (NUMALR = 0) Then
                NS.Lv = L / 4
            End If
            Dim s As Single = NS.Lv * 1000

            Dim checker1 As New PRISAVIA.mibeFen.ANZS_slab_section_check
            Dim d_over As Double = Deck.h / 1000
            Dim r As Double = Stud.dia / 1000
            ' th_w_c_a is the trough width plus half the gap left after the trough and crest in
            ' one pitch, in metres. With st 300, wtr 150 and wcr 100 it is 0.175. When st − wcr is
            ' narrower than the trough, that width is used instead.
            Dim th_w_c_a As Double = (Deck.wtr + (Deck.st - Deck.wtr - Deck.wcr) / 2) / 1000
            Dim D_bw As Single = Deck.st - Deck.wcr
            If D_bw < Deck.wtr Then
                th_w_c_a = D_bw / 1000
            End If

            Dim m As Double = Deck.t / 1000
            Dim pym As Double = Deck.py * 1000000
            Dim fckm As Double = Slab.fck * 1000000
            Dim u_over As Double = 450000000                                'assume yield strength of metal sheet is 450 Mpa.
            Dim phi_lc_bond As Double = ANZsf.phi_sr
            Dim phi_mr_bond As Double = ANZsf.phi_ls
            Dim Ecm As Double = Slab.Ecm * 1000000000
            Dim lsa As Double = dp / 1000

            ' The bond parameters Mr and Kr are scaled by 1e6, and the area dc goes from mm² to
            ' m².
            Dim Mbnd As Double = Deck.Mr * 1000000
            Dim Kf_bond As Double = Deck.Kr * 1000000
            Dim Ars As Double = dc / 1000000

            ' The shear spans come from the two load combinations evaluated in chkBM.
            Dim Lv1 As Double = NS.Lv1_EC
            Dim Lv2 As Double = NS.Lv2_EC

            Dim VRdBL_Cross, VRdFrd_cross As Double
            VRdBL_Cross = Double.NaN
            VRdFrd_cross = Double.NaN

            ' The checker returns one longitudinal-shear resistance per shear span, in newtons,
            ' and writes its working to rslt_intermediate.
            Call checker1.EC_NS_slab_Longitudinal_shear(Stud.No, Stud.Use, d_over, r, th_w_c_a, m, pym, fckm, u_over,
                                                              phi_lc_bond, phi_mr_bond, Ecm, lsa, Mbnd, Kf_bond, Ars, Lv1, Lv2, VRdBL_Cross, VRdFrd_cross, rslt_intermediate)

            Dim Vbond1, Vbond2 As Single
            ' Resistances are converted to kN. Vbond1 pairs with the first combination's shear and
            ' Vbond2 with the second.
            Vbond1 = VRdBL_Cross / 1000  'the bond can only break in one place, the two values are not in series
            Vbond2 = VRdFrd_cross / 1000
            'allow for self-weight
            If Deck.Prop = 0 Then
                NS.Vas1_EC = NS.Va1_EC - 1 * (lLoad.dld + lLoad.dlc + lLoad.reinft) * 0.5 * L * 1
                NS.Vas2_EC = NS.Va2_EC - 1 * (lLoad.dld + lLoad.dlc + lLoad.reinft) * 0.5 * L * 1
            Else
                NS.Vas1_EC = NS.Va1_EC
                NS.Vas2_EC = NS.Va2_EC
            End If
            Dim uf1 As Single
            Dim uf2 As Single

            ' Each combination's utilisation is its net shear over its own resistance. A zero
            ' resistance gives an infinite Single rather than an exception.
            uf1 = (NS.Vas1_EC) / Vbond1
            uf2 = (NS.Vas2_EC) / Vbond2

            UF = Math.Max(uf1, uf2)

            ' The combination with the higher ratio supplies the reported resistance, shear span
            ' and shear, and a tie picks the first combination.
            If uf1 >= uf2 Then
                NS.VS = Vbond1
                NS.V_deck = Vbond1
                NS.Lv = NS.Lv1_EC

                NS.Vas = NS.Vas1_EC
            Else
                NS.VS = Vbond2
                NS.V_deck = Vbond2
                NS.Lv = NS.Lv2_EC

                NS.Vas = NS.Vas2_EC
            End If

            ufs.gg1 = uf1
            ufs.gg2 = uf2
            ufs.gg = Math.Max(uf1, uf2)

            NS.V_bar = vbar
            NS.M_bar = MbE
            NS.V_stud = vstud
            If ufs.ns < ufs.gg Then
                ufs.ns = ufs.gg
            End If
        Else
            ufs.gg = 0                                                 'longitudinal shear between deck and concrete not checked from 18 - 12.05 onwards
        End If
    End Sub
    Public Sub chkV(ByRef Fail As Boolean, ByRef bR As Single, ByRef ds As Single, ByRef v As Single, ByRef vc As Single, ByRef VRc As Single, ByRef VRp As Single, ByRef UF As Single, ByRef strix As String)
        Dim t, yp, Ape, fc, Va As Single
        Dim ua, ub, uc, ud, ue, ug, uh, ui, uj, uk, ul As Single
        Dim d1, b, c, d, ag As Single
        Dim bw As Double
        Dim Mdes As Single
        Dim i1 As Single
        Dim rslt_intermediate1, rslt_intermediate2 As Types_base.rslt_int

        ' Same load-set index as in chkWebCrush, (Prop + 1)·SpanType.
        i1 = (Deck.Prop + 1) * SpanType

        Call calcGeomData(t, yp, Ape, ds, ag)
        fc = Deck.Em * 1000

        ' a is the web depth over the hypotenuse of ag and the depth: ag 30 with h 40 gives 40/50
        ' = 0.8.
        Dim a As Single = (Deck.h / (Math.Sqrt((ag ^ 2) + (Deck.h ^ 2))))

        ' In construction, ShearResistance_EC returns the resistance in newtons and the
        ' utilisation. The resistance is stored in kN in both CS.Vr and Deck.Vr, and Au_ploadcheck
        ' reads Deck.Vr.
        If conStage = 1 Then
            Dim Va_Dbl As Double = Double.NaN
            Call ANZSController.ShearResistance_EC(i1, Va, Va_Dbl, UF)
            CS.Vr = Va_Dbl / 1000
            Deck.Vr = CS.Vr
            ufs.bb = UF                 'Stored for ultimate limit checks

            If ufs.cs < ufs.bb Then
                ufs.cs = ufs.bb
            End If
        Else
            ' The rib width is min(st − wcr, wtr) when crest and trough together exceed the pitch.
            ' Otherwise it is their average: st 300, wcr 100 and wtr 150 give (200 + 150)/2 = 175.
            If Deck.wcr + Deck.wtr > Deck.st Then
                bR = MIN(Deck.st - Deck.wcr, Deck.wtr)
            Else
                bR = (Deck.st - Deck.wcr + Deck.wtr) / 2
            End If

            b = Slab.h
            a = Deck.h
            c = Bar.Apm
            d = Slab.h - Bar.yr
            d1 = ds
            'the value of ds passed in by reference is not used. Instead NS.ds is fully calculated here.
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                t = Deck.Ape * Deck.t / 1.21
                ds = Slab.h - 105
                d1 = ds

            End If

            'deck geometry
            bw = Deck.wtr / 1000
            ' Inputs for the cross-section checker, in metres, m², pascals and newtons. The two
            ' applied shears come from chkBM's two combinations.
            Dim z_h As Double = Deck.st / 1000
            Dim hyph_e As Double = (Slab.h - Deck.yp) / 1000
            Dim Ape_d As Double = Deck.Ape / 1000000
            Dim fckm As Double = Slab.fck * 1000000
            Dim VLoadea As Double = NS.Va1_EC * 1000
            Dim VLoadea2 As Double = NS.Va2_EC * 1000

            Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check
            ' Shallow decks pass 0 and other decks pass a fixed nonzero constant to the non-bar
            ' checker.
            Dim nu_deck_type As Double = -1
            'Vertical shear ec2 part1
            If typeofdeck = typeofdeck_index.Shallow_Deck Then
                nu_deck_type = 0
            Else
                nu_deck_type = 39460
            End If

            ' A flat top flange means a shallow deck whose crest and trough fit within one pitch.
            Dim isTopFlangeFlat As Boolean = IIf(((Deck.wcr + Deck.wtr <= Deck.st) And typeofdeck = typeofdeck_index.Shallow_Deck), True, False)

            Dim VRdt_cross1, VRdt_cross2 As Double ' Shear resistance at a cross-section 'one per load case.
            Dim VRdc_cross1, VRdc_cross2 As Double 'shear resitance per unit width of slab 'one per load case.

            'Use Dutch approach if it's enabled (by user) and it works.
            If ((isTopFlangeFlat) And (Bar.dia <> 0) And (AnOptions.UseDutchVericalShearModel) = True) Then
                ' The bar model runs only for a flat top flange, a nonzero bar diameter and the
                ' user option. Each call runs the same geometry against one combination's shear.
                checker.EC_NS_slab_Shear_resist_Cross_section_WithBars(Deck.wtr, Deck.st, Deck.wcr, Deck.h, Deck.t, Deck.py, Slab.h, Mesh.cover, Mesh.dia, Mesh.A, Bar.yr, Bar.Apm, fckm, VLoadea, VRdc_cross1, VRdt_cross1, strix, rslt_intermediate1)
                checker.EC_NS_slab_Shear_resist_Cross_section_WithBars(Deck.wtr, Deck.st, Deck.wcr, Deck.h, Deck.t, Deck.py, Slab.h, Mesh.cover, Mesh.dia, Mesh.A, Bar.yr, Bar.Apm, fckm, VLoadea2, VRdc_cross2, VRdt_cross2, strix, rslt_intermediate2)

                Dim rslt_aux As Types_base.rslt_int

                ' The combination with the larger VRdt_cross supplies ufs.hh, the reported shear
                ' and the resistance, and a tie picks the second. The chosen intermediate results,
                ' including the mesh-based fields, are copied into the shared rslt_intermediate
                ' for reporting.
                If VRdt_cross1 > VRdt_cross2 Then
                    'Actually this doesn't make any difference as the resulting MIN() below is the same.
                    'Nevertheless we'll remain consistent with the old code as best we can for now.
                    NS.Va = VLoadea / 1000
                    ufs.hh = VRdt_cross1
                    NS.Vr = VRdc_cross1 / 1000
                    rslt_aux = rslt_intermediate1
                Else
                    NS.Va = VLoadea2 / 1000
                    ufs.hh = VRdt_cross2
                    NS.Vr = VRdc_cross2 / 1000
                    rslt_aux = rslt_intermediate2
                End If


                ' This flag records which model produced the reported intermediate values.
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.UseDutchVericalShearModel = True

                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.bw
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.k
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.nu_min
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.rho_l
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.V_Rdc

                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.bw_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.k_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh

                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.Vlu = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.Vlu
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.a = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.a
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.VRd_p = rslt_aux.EC_NS_slab_Shear_resist_Cross_section.VRd_p

            Else
                'Without the Dutch model.
                checker.EC_NS_slab_Shear_resist_Cross_section(bw, z_h, hyph_e, Ape_d, fckm, VLoadea,
                                                            VRdc_cross1, VRdt_cross1, strix, rslt_intermediate1, nu_deck_type)
                ' The second combination's check uses the same section and a different shear.
                checker.EC_NS_slab_Shear_resist_Cross_section(bw, z_h, hyph_e,
                                                    Ape_d, fckm, VLoadea2, VRdc_cross2, VRdt_cross2, strix, rslt_intermediate2, nu_deck_type)
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.UseDutchVericalShearModel = False

                ' Same selection rule as the bar model, but only six intermediate fields are
                ' copied.
                If VRdt_cross1 > VRdt_cross2 Then
                    NS.Va = VLoadea / 1000
                    ufs.hh = VRdt_cross1

                    NS.Vr = VRdc_cross1 / 1000

                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.bw
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.k
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.nu_min
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = rslt_intermediate1.EC_NS_slab_Shear_resist_Cross_section.rho_l
                Else
                    NS.Va = VLoadea2 / 1000
                    ufs.hh = VRdt_cross2
                    NS.Vr = VRdc_cross2 / 1000
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.bw
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.k
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.nu_min
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = rslt_intermediate2.EC_NS_slab_Shear_resist_Cross_section.rho_l
                End If
            End If

            ' Raises the composite-stage governing utilisation.
            If ufs.ns < ufs.hh Then
                ufs.ns = ufs.hh
            End If
        End If

    End Sub

    Public Sub chkPunchShear(ByRef ds As Single, ByRef W_total As Single, ByRef VS As Single, ByRef UF As Single, ByRef FailLoad As String, ByRef LoadType As Single, ByRef PunchVmax As Single, ByRef PunchVdes As Single, ByRef shearA As Single, ByRef strix As String)
        Dim ee, MaxUF, ua, ub As Single
        Dim af, bf As Single
        Dim j, k As Single
        Dim yv, Wd, Wv, Lv, aw, bw As Single
        Dim recw, dcw As Single
        Dim UDread As Single
        Dim ie, SpPunch As Single
        Dim nu_max_a As Single
        ' Results are cleared first, so a run with no loads reports a punching utilisation of
        ' zero.
        ufs.pp = 0
        Punch.shearA = 0 'Punching shear area
        Punch.punchVMax = 0 'Maximum punching Shear
        Punch.punchVdes = 0 ' Design punching Shear
        Dim uf1 As Single

        nu_max_a = 1000

        ' Returning here skips the Punch record and ufs.ns updates below. Only the fields already
        ' reset keep their zeros.
        If ((NUMALL = 0) And (NUMALR = 0)) Then

            Exit Sub
        End If

        Dim t_dummy, Ip, y_dummy, dp As Single
        ' ds is returned to the caller by reference and later stored in Punch.ds.
        calcGeomData(t_dummy, Ip, y_dummy, ds, dp)

        Dim d_p As Single = ds
        Dim Ape As Single = Bar.Apm
        ' d_ave is at least 0.15. Bar area 300 with a 150 slab on a 60 deck gives 300/900 ≈ 0.333.
        ' It is used only for the line-load ratio ie.
        Dim d_ave As Single = Math.Max(3 / 20, Ape / (10 * (Slab.h - Deck.h)))
        Dim c_par As Single = 3 / 20

        Dim gamq As Single = Europsf.gamq
        ' Each point-load row supplies its dead part, width, Lv and position in columns 1 to 4.
        ' Columns 6 to 12 receive the results.
        For j = 1 To NUMALR

            Wd = lLoad.ALR(j, 1)
            Wv = lLoad.ALR(j, 2)
            Lv = lLoad.ALR(j, 3)
            dcw = lLoad.ALR(j, 4)
            recw = Wv
            'For Aust./NZ code:
            aw = 1000                                  'sufficient to prevent punching shear failure.
            Dim gamma_c As Single
            ' Loads tagged "L" take the live-load factor and every other tag takes the dead-load
            ' factor.
            If lLoad.ALRt(j) = "L" Then
                gamma_c = Europsf.gamq
            Else
                gamma_c = Europsf.gamg
            End If

            ' The factored load is the slab's distributed load, less its factored imposed part,
            ' over the load width, plus the factored point load. For example, udlT 10, ilo 3, gamq
            ' 1.5 and Wv 500 give 5.5·0.5 = 2.75. A Wd of 20 at 1.5 gives 30, so W_total is 32.75.
            Dim w_sls_uda As Single = (NS.udlT - (lLoad.ilo * gamq)) * 1 * Wv / 1000
            Dim w_uls_gud As Single = Wd * 1 * gamma_c

            W_total = w_sls_uda + w_uls_gud  'factored load

            ' now make a new Punching Shear check calculation.
            Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check
            ' The applied load is in newtons. For point loads the phi argument is 1, and the width
            ' in metres is passed as x_param.
            Dim a_w_param As Double = W_total * 1000
            Dim z_up As Double = Deck.h / 1000
            Dim z_l As Double = Slab.h / 1000   'overall depth of the slab.
            Dim d_w_param As Double = (Slab.h - Deck.yp) / 1000   'position to the centroid of the steel over decking
            Dim phi_slab_prm As Double = 1
            Dim x_param As Double = lLoad.ALR(j, 2) / 1000
            Dim AnBNet As Double = Mesh.A / 1000000
            Dim Ac_zx As Double = Mesh.A / 1000000
            Dim fck_1 As Double = Slab.fck * 1000000  'characterisic cylindrical strength of the concrete, fc'
            Dim gamma_c_param As Double = Europsf.gamc 'Safety factor for concrete
            Dim wtr_local As Double = Deck.wtr / 1000          'wdth of the web
            Dim st_local As Double = Deck.st / 1000

            Dim PunchV As Double
            Dim UFcode As Double
            Dim RData As Types_base.rslt_int
            ' PunchV returns the resistance and UFcode the utilisation. RData holds the
            ' intermediate stresses and areas.
            Call checker.EC_NS_slab_Punching_shear(a_w_param, z_up, z_l, d_w_param, phi_slab_prm, x_param, AnBNet, Ac_zx, fck_1, gamma_c_param,
                                                   PunchV, UFcode, strix, RData, wtr_local, st_local)

            ' Columns 6, 7 and 8 store resistance (kN), applied load (kN) and utilisation. Columns
            ' 9 to 12 store the stresses in MPa and the areas in mm².
            lLoad.ALR(j, 6) = PunchV / 1000
            lLoad.ALR(j, 7) = a_w_param / 1000
            lLoad.ALR(j, 8) = UFcode

            lLoad.ALR(j, 9) = RData.EC_NS_slab_Punch_shear.nu_Rdmax / 1000000
            lLoad.ALR(j, 10) = RData.EC_NS_slab_Punch_shear.ShearA_conc * 1000000
            lLoad.ALR(j, 11) = RData.EC_NS_slab_Punch_shear.nu_Rdc / 1000000
            lLoad.ALR(j, 12) = RData.EC_NS_slab_Punch_shear.ShearA_control * 1000000

        Next

        'start combining punching shear loads that act same place
        For j = 1 To NUMALR
            ' Flags mark rows already merged into an earlier row. They are cleared on every call
            ' because lLoad persists.
            lLoad.ALRflg(j) = False
        Next
        For j = 1 To NUMALR
            ' Each unmerged row heads a group, with its label starting as its own number. Later
            ' rows with the same width and position add their load to it, get flagged, and extend
            ' the label, for example "1 and 3". The group utilisation is the summed load over the
            ' head's resistance: 20 + 15 over 70 gives 0.5. Flagged rows keep their own column 8
            ' and are still searched below.
            If Not lLoad.ALRflg(j) Then
                lLoad.ALRc(j) = j

                For k = j + 1 To NUMALR
                    If lLoad.ALR(j, 2) = lLoad.ALR(k, 2) Then
                        If lLoad.ALR(j, 4) = lLoad.ALR(k, 4) Then
                            lLoad.ALR(j, 7) = lLoad.ALR(j, 7) + lLoad.ALR(k, 7)
                            uf1 = lLoad.ALR(j, 6)
                            lLoad.ALRc(j) = lLoad.ALRc(j) + " and " & k
                            lLoad.ALRflg(k) = True
                            lLoad.ALR(j, 8) = lLoad.ALR(j, 7) / uf1
                        End If
                    End If
                Next
            End If
        Next
        'end of adjust code 9.4.2007

        For j = 1 To NUMALR
            ' The search keeps strictly larger ratios, so the first row wins a tie and only
            ' positive ratios replace the reset value. LoadType 2 marks point loads. The winner's
            ' intermediate values go into rslt_intermediate for reporting.
            If lLoad.ALR(j, 8) > ufs.pp Then
                ufs.pp = lLoad.ALR(j, 8)
                FailLoad = lLoad.ALRc(j)
                LoadType = 2
                PunchVmax = lLoad.ALR(j, 7)
                W_total = lLoad.ALR(j, 7)
                PunchVdes = lLoad.ALR(j, 6)
                UF = ufs.pp

                'Reset the arguments of the punching shear for the most heavily loaded condition,
                'without changing any other argument in the associated subroutine (which causes problems).
                'This is an ungainly piece of code that we should revisit some time.
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.ALR(j, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.ALR(j, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.ALR(j, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.ALR(j, 12)

            End If
        Next

        '########################- do punching shear for continuously distributed loads##############################################################################
        For j = 1 To NUMALL

            ' Line-load rows hold the dead part, width, Lv, start and end. The loaded length yv is
            ' end minus start.
            Wd = lLoad.all(j, 1)
            Wv = lLoad.all(j, 2)
            Lv = lLoad.all(j, 3)
            recw = lLoad.all(j, 4)
            aw = lLoad.all(j, 5)
            yv = aw - recw
            bw = Wv
            'For Aust./NZ code:
            ie = (c_par * yv + d_ave * bw) / (yv + bw)
            Dim gamma_c As Single
            If lLoad.ALLt(j) = "L" Then
                gamma_c = Europsf.gamq
            Else
                gamma_c = Europsf.gamg
            End If

            ' The factored load combines the net distributed load over the yv·bw patch (mm² to m²
            ' via 1e6) with the factored line load over yv in metres. For example, udlT 10, ilo 3,
            ' gamq 1.5, yv 2000 and bw 300 give 3.3. Wd 5 at 1.35 over 2 m gives 13.5.
            Dim w_sls_uda As Single = (NS.udlT - (lLoad.ilo * gamq)) * yv * bw / 1000000
            Dim w_uls_gud As Single = Wd * yv / 1000 * gamma_c

            W_total = w_sls_uda + w_uls_gud                       'factored load

            ' now make a new Punching Shear check calculation.
            Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check
            Dim a_w_param As Double = W_total * 1000
            Dim z_up As Double = Deck.h / 1000
            Dim z_l As Double = Slab.h / 1000    'overall depth of the slab.
            Dim d_w_param As Double = (Slab.h - Deck.yp) / 1000    'position to the centroid of the steel over decking
            ' Unlike point loads, the width in metres is passed as the phi argument and the loaded
            ' length as x_param.
            Dim phi_slab_prm As Double = lLoad.all(j, 2) / 1000
            Dim x_param As Double = (lLoad.all(j, 5) - lLoad.all(j, 4)) / 1000
            Dim AnBNet As Double = Mesh.A / 1000000
            Dim Ac_zx As Double = Mesh.A / 1000000
            Dim fck_1 As Double = Slab.fck * 1000000
            Dim gamma_c_param As Double = Europsf.gamc 'Safety factor for concrete
            Dim C_Rdc As Double = Double.NaN
            Dim V_Ed As Double = Double.NaN
            Dim wtr_local As Double = Deck.wtr / 1000          'wdth of the web
            Dim st_local As Double = Deck.st / 1000
            Dim RData As Types_base.rslt_int

            ' V_Ed and C_Rdc receive the resistance and utilisation outputs, in the same positions
            ' as PunchV and UFcode above.
            Call checker.EC_NS_slab_Punching_shear(a_w_param, z_up, z_l, d_w_param, phi_slab_prm, x_param, AnBNet, Ac_zx, fck_1, gamma_c_param,
                                                             V_Ed, C_Rdc, strix, RData, wtr_local, st_local)
            lLoad.all(j, 6) = V_Ed / 1000
            lLoad.all(j, 7) = a_w_param / 1000
            lLoad.all(j, 8) = C_Rdc
            lLoad.all(j, 9) = RData.EC_NS_slab_Punch_shear.nu_Rdmax / 1000000
            lLoad.all(j, 10) = RData.EC_NS_slab_Punch_shear.ShearA_conc * 1000000
            lLoad.all(j, 11) = RData.EC_NS_slab_Punch_shear.nu_Rdc / 1000000
            lLoad.all(j, 12) = RData.EC_NS_slab_Punch_shear.ShearA_control * 1000000
        Next

        'start combining punching shear loads that act same place
        For j = 1 To NUMALL
            lLoad.ALLflg(j) = False
        Next
        ' Line loads merge only when width, start and end all match, using the same summing and
        ' labelling as point loads.
        For j = 1 To NUMALL
            If Not lLoad.ALLflg(j) Then
                lLoad.ALLc(j) = j

                For k = j + 1 To NUMALL
                    If lLoad.all(j, 2) = lLoad.all(k, 2) Then
                        If lLoad.all(j, 4) = lLoad.all(k, 4) Then
                            If lLoad.all(j, 5) = lLoad.all(k, 5) Then
                                lLoad.all(j, 7) = lLoad.all(j, 7) + lLoad.all(k, 7)
                                uf1 = lLoad.all(j, 6)
                                lLoad.ALLc(j) = lLoad.ALLc(j) + " and " & k
                                lLoad.ALLflg(k) = True
                                lLoad.all(j, 8) = lLoad.all(j, 7) / uf1
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' The search continues from the point-load maximum already in ufs.pp. A line load takes
        ' over only if its ratio is strictly larger, and it then sets LoadType 1.
        For j = 1 To NUMALL
            If lLoad.all(j, 8) > ufs.pp Then
                ufs.pp = lLoad.all(j, 8)
                FailLoad = lLoad.ALLc(j)
                LoadType = 1
                PunchVmax = lLoad.all(j, 7)
                W_total = lLoad.all(j, 7)
                PunchVdes = lLoad.all(j, 6)
                UF = ufs.pp

                'Reset the arguments of the punching shear for the most heavily loaded condition,
                'without changing any other argument in the associated subroutine (which causes problems).
                'This is an ungainly piece of code that we should revisit some time.
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.all(j, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.all(j, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.all(j, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.all(j, 12)

            End If
        Next

        ' If no row produced a positive ratio, W_total still holds the last total computed in the
        ' loops. VS and shearA are copied as the caller passed them.
        Punch.ds = ds
        Punch.W_total = W_total
        Punch.VS = VS
        Punch.failLoad = FailLoad
        Punch.loadType = LoadType
        Punch.punchVMax = PunchVmax 'Maximum punching Shear
        Punch.punchVdes = PunchVdes 'Design punching Shear
        Punch.shearA = shearA 'Punching shear area

        ' Intermediate values are narrowed to Single for the Punch record.
        Punch.nu_Rdmax = CSng(rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax)
        Punch.nu_Rdc = CSng(rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc)
        Punch.ShearA_conc = CSng(rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc)
        Punch.ShearA_control = CSng(rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control)

        If ufs.ns < ufs.pp Then
            ufs.ns = ufs.pp
        End If
    End Sub

    Public Sub chkWCandBM(ByRef Fail As Boolean, ByRef strix As String)
        ' Runs only in the construction stage, and skips single unpropped spans.
        If conStage <> 1 Then Exit Sub

        If SpanType = spanType_index.stSINGLE And Deck.Prop = 0 Then Exit Sub
        Dim ua, ub, uc, ud As Single
        Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check

        Dim UF_ec2_sag As Double = Double.NaN
        Dim UF_ec2_sag1 As Double = Double.NaN
        Dim UF_ec2_sag2 As Double = Double.NaN
        ' Sagging values are taken at the maximum-stress point and hogging values at the maximum
        ' reaction, all scaled by 1000. The resistance is Deck.MrN factored by phi_cs.
        Dim Msag As Double = CS.ManW * 1000 'Bending Moment at maximum stress point from Eurocode
        Dim Vsag As Double = CS.VaW * 1000 'Shear Force at maximum stress point from Eurocode
        Dim Mhog As Double = CS.ManWMaxReac * 1000 'Bending moment at location where max. Reaction is acting.
        Dim Vhog As Double = CS.VaWMaxReac * 1000 'Shear force at location where max. reaction is acting
        Dim MrPos As Double = Deck.MrN * 1000 * ANZsf.phi_cs

        Dim prop_width_web_crush As Double = Deck.Pw * 1000

        Dim Intrx1, Intrx2 As Double
        Dim Intrx3, Intrx4 As Double
        Dim lod_set As Integer
        ' The combined limit defaults to 1.25. A project meta property named
        ' web_crushing_combined_uf overrides it, and CSng raises InvalidCastException if that
        ' value is not numeric.
        Dim web_crush_ec2_combined_uf_factor As Single = 1.25
        'replace the Prob model UF limit (1.33) with a more conservative UF limit

        If (MetaPropertyExtender.HasMetaProperty(PrisaviaProject, "web_crushing_combined_uf")) Then
            web_crush_ec2_combined_uf_factor = CSng(MetaPropertyExtender.GetMetaProperty(PrisaviaProject, "web_crushing_combined_uf"))
        End If

        'web_crush_ec2_combined_uf_factor passed through to old and new methods.
        checker.EC_CS_slab_Web_Crushing_and_Moment_Interaction(Msag, Vsag, Mhog, Vhog, MrPos, lod_set, prop_width_web_crush, UF_ec2_sag, UF_ec2_sag1, UF_ec2_sag2, Intrx1, Intrx2, strix, Intrx3, Intrx4,
                                                                lod_set, -1, -1, -1, web_crush_ec2_combined_uf_factor)
        ' The checker returns the governing and both partial ratios. ufs.cs is raised to the
        ' governing one.
        ufs.ee1 = UF_ec2_sag1
        ufs.ee2 = UF_ec2_sag2
        ufs.ee = UF_ec2_sag
        If ufs.cs < ufs.ee Then
            ufs.cs = ufs.ee
        End If
    End Sub


    Public Sub chkBMV(ByRef Fail As Boolean, ByRef strix As String)
        ' Same stage and span gating as chkWCandBM.
        If conStage <> 1 Then Exit Sub
        If SpanType = spanType_index.stSINGLE And Deck.Prop = 0 Then Exit Sub

        Dim ua As Single


        Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check

        Dim Ds As Double = (Deck.h - Deck.t) / 1000

        ' b2 is half of (pitch − crest + trough). SummerH is the sloping web length from its
        ' horizontal run (b2 − wtr) and rise (h − t). A run of 0.025 m with a rise of 0.059 m
        ' gives about 0.064 m.
        Dim b2 As Double = (Deck.st - Deck.wcr + Deck.wtr) / 2 / 1000
        Dim SummerH_Dbl As Double = Math.Sqrt((b2 - Deck.wtr / 1000) ^ 2 + (Deck.h / 1000 - Deck.t / 1000) ^ 2)
        Dim A_dbl As Double = Deck.t / 1000
        Dim Dbw As Double = Deck.st - Deck.wcr
        Dim STheta_Dbl As Double

        ' The web angle uses the same rule as chkWebCrush and is converted to degrees.
        If Dbw < Deck.wtr Then
            Dim ain2 As Double = (Deck.wtr - Dbw) / 2000
            STheta_Dbl = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / ain2)
        Else
            STheta_Dbl = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (b2 - Deck.wtr / 1000))
        End If

        STheta_Dbl = STheta_Dbl * 180 / Math.PI

        Dim UF_ec2_sag As Double
        Dim phii As Double = ANZsf.phi_v 'phi factor for shear
        Dim stiffFy_Dbl As Double = Deck.py * 1000000 'yield stress of sheeting material
        Dim stiffEm_Dbl As Double = Deck.Em * 1000000000

        'ignore stiffeners at supports in AS/NZS code
        Dim StiffTyp As lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support = lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
        'web_without_stiffening:	metal sheet without stiffening at support
        'web_with_end_stiffening: metal sheet with end stiffening at support located at a distance smaller than 100mm from the edge of the support
        'web_with_intermediate_stiffening:	metal sheet with intermediate stiffening at support located at a distance larger than 100mm from the edge the support
        'web_with_end_and_intermediate_stiffening:	metal sheet with end and itermediate stiffening at support
        StiffTyp = lorvaraANZSTypes.slab.types.en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
        Dim bearing_Dbl As Double = Deck.st / 1000
        Dim lod_set As Integer = (Deck.Prop + 1) * SpanType
        ' Two action pairs are checked: one at the maximum-moment point and one at the point of
        ' maximum intermediate shear.
        Dim VsagE As Double = CS.VaMW * 1000
        Dim VsagEde As Double = CS.VAMWMaxIntermShear * 1000
        Dim MsagE As Double = CS.ManW * 1000
        Dim MsagEde As Double = CS.ManWMaxIntermShear * 1000

        Dim Intrx1 As Double = Double.NaN
        Dim Vr_aux_Dbl1 As Double = Double.NaN
        Dim Vr_aux_Dbl2 As Double = Double.NaN

        Dim l_stamp As String = String.Empty

        Dim MrPos As Double = Deck.MrN * 1000 * ANZsf.phi_cs
        Dim MfRd As Double = Deck.MfRd * 1000
        Dim MplRd As Double = Deck.MplRd * 1000
        Dim UF_mv_all As Double = Double.NaN

        ' Each call writes its utilisation into its own Vr_aux output. UF_mv_all and l_stamp are
        ' overwritten by the second call.
        checker.EC_CS_slab_Shear_Moment_Interaction(Ds, SummerH_Dbl, A_dbl, STheta_Dbl, phii, stiffFy_Dbl, stiffEm_Dbl, StiffTyp, bearing_Dbl,
                                               VsagE, MsagE, MrPos,
                                               MfRd, MplRd, UF_mv_all, Vr_aux_Dbl1, l_stamp, strix, 1.3)
        checker.EC_CS_slab_Shear_Moment_Interaction(Ds, SummerH_Dbl, A_dbl, STheta_Dbl, phii, stiffFy_Dbl, stiffEm_Dbl, StiffTyp, bearing_Dbl,
                                              VsagEde, MsagEde, MrPos,
                                              MfRd, MplRd, UF_mv_all, Vr_aux_Dbl2, l_stamp, strix, 1.3)

        ' The governing shear-moment ratio is the larger of the two points.
        UF_ec2_sag = Math.Max(Vr_aux_Dbl1, Vr_aux_Dbl2)

        ufs.dd = UF_ec2_sag
        ufs.dd1 = Vr_aux_Dbl1
        ufs.dd2 = Vr_aux_Dbl2
        If ufs.cs < ufs.dd Then
            ufs.cs = ufs.dd
        End If
    End Sub


    Public Sub Au_ploadcheck(ByRef Fail As Boolean, ByRef strix As String)
        Dim psf As Double                 'point load safety factor
        ' Point loads use the dead-load factor as their safety factor.
        psf = Europsf.gamg               ' in ANZS point loads taken as point
        Dim gamq As Double = Europsf.gamq
        Dim Psagv As Double = Double.NaN               'loads in kN
        Dim pload As Double = Double.NaN
        Dim UFsag As Double = Double.NaN


        'cf Reaction is being checked here rather than sagging moment
        Dim i1 As Integer = (Deck.Prop + 1) * SpanType
        Dim VRep As Double
        ' The resistances come from earlier checks: Deck.Vr from construction-stage chkV and
        ' Deck.Pw from chkWebCrush, both converted from kN.
        VRep = Deck.Vr * 1000
        Dim Pwpl As Double
        Pwpl = Deck.Pw * 1000

        Dim checker As New PRISAVIA.mibeFen.ANZS_slab_section_check
        Dim ba As Double = Deck.st / 1000
        ' The checker's pload output is the utilisation stored in ufs.pl.
        Call checker.ANZS_point_load_check_at_support_for_construction(Psagv, psf, UFsag, i1, gamq, VRep, Pwpl, pload, ba)
        ufs.pl = pload
        If ufs.cs < ufs.pl Then
            ufs.cs = ufs.pl
        End If

    End Sub

    Sub chkCSDeflection(ByVal nospans As Integer, ByRef Fail As Boolean, ByRef strix As String)

        Dim consCri As Single    ' Assign consCri Critical deflection span ratio
        Dim UFdef As Single      ' Deflection ratio under permanent load for construction phase

        ' Without ponding, the limit is the least of slab depth/10, span/cdLnP (span in mm) and
        ' the absolute limit cdLAnP. For example, h 150, a 3 m span with cdLnP 180, and cdLAnP 20
        ' give min(15, 16.7, 20) = 15. With ponding, the ponding ratios set the limit, and the
        ' non-ponding limit is still stored for reporting.
        If AnOptions.isPondingApplied = False Then
            consCri = Math.Min(Slab.h / 10, Math.Min(((Deck.Leff * 1000) / lLoad.cdLnP), (lLoad.cdLAnP)))
            lLoad.cdLnPcrit = consCri
        ElseIf AnOptions.isPondingApplied = True Then
            consCri = Math.Min(((Deck.Leff * 1000) / lLoad.cdL), (lLoad.cdLA))
            lLoad.cdLPcrit = consCri
            lLoad.cdLnPcrit = Math.Min(Slab.h / 10, Math.Min(((Deck.Leff * 1000) / lLoad.cdLnP), (lLoad.cdLAnP)))
        End If
        ' The utilisation is the construction deflection over the limit. ufs.def keeps the largest
        ' deflection-type ratio.
        UFdef = CS.def / (consCri)

        ufs.ii = UFdef
        If ufs.ii > ufs.def Then
            ufs.def = ufs.ii

        End If

        ' For more than one span, the serviceability moment-shear interaction at internal supports
        ' is checked with kN-unit actions and the hogging resistance factored by phi_cs. Single
        ' spans report zeros.
        If nospans > 1 Then 'UF for internal supports.
            'cf Continuous spans deflection condition modified as per ANZSl1170.4-Clause 2.5.5.3

            Dim checker1 As New PRISAVIA.mibeFen.ANZS_slab_section_check
            Dim MrNeg As Double = Deck.MrN * ANZsf.phi_cs 'Negative hog/sag
            Dim Prw As Double = Deck.Pw

            Dim MInt, Vhog, Mhog, Vint As Double
            MInt = CS.ManSLS
            Vhog = CS.VaSLSMaxHog
            Mhog = CS.ManSLSMaxReact
            Vint = CS.VaSLS

            Dim intrx1 As Double = Double.NaN
            Dim intrx2 As Double = Double.NaN
            Dim intrx3 As Double = Double.NaN
            'replace the Prob model UF limit (1.33) with a more conservative UF limit

            Dim web_crush_ec2_combined_uf_factor As Single = 1.25

            ' The same meta-property override of the 1.25 combined limit as in chkWCandBM.
            If (MetaPropertyExtender.HasMetaProperty(PrisaviaProject, "web_crushing_combined_uf")) Then
                web_crush_ec2_combined_uf_factor = CSng(MetaPropertyExtender.GetMetaProperty(PrisaviaProject, "web_crushing_combined_uf"))
            End If


            'web_crush_ec2_combined_uf_factor passed through to old and new methods.
            checker1.EC_SLS_slab_interaction_at_internal_support(MInt, Vhog, Mhog, Vint, MrNeg, Prw, intrx1, intrx2, intrx3,
                                           strix, web_crush_ec2_combined_uf_factor)

            ' The three interaction results are stored without raising any governing maximum.
            ufs.i2 = intrx1
            ufs.i21 = intrx2
            ufs.i22 = intrx3
        Else
            ufs.i2 = 0
            ufs.i21 = 0
            ufs.i22 = 0
        End If
    End Sub

    Public Sub chkNSDeflection(ByRef Fail As Boolean, ByRef strix As String)
        ' Deflection ratios based upon those in ANZS 1170.4 Table 2.2
        Dim consCri As Single        ' Assign consCri Critical deflection span ratio

        ' The imposed-load deflection limit is the smaller of span/idL (span in mm) and the
        ' absolute limit idLA.
        consCri = Math.Min(((Slab.Leff * 1000) / lLoad.idL), (lLoad.idLA))

        ufs.jj = NS.def / consCri
        If ufs.jj > ufs.def Then
            ufs.def = ufs.jj

        End If

        ' Total deflection sums the prop-removal, additional and imposed parts and is checked
        ' against span/tdL and tdLA.
        consCri = Math.Min(((Slab.Leff * 1000) / lLoad.tdL), (lLoad.tdLA))
        ufs.kk = (NS.defpr + NS.defA + NS.def) / consCri


        If ufs.kk > ufs.def Then
            ufs.def = ufs.kk

        End If
    End Sub

    Public Sub chkDynamics(ByRef Fail As Boolean, ByRef frequency As Single, ByRef strix As String)
        ' Dynamic checks based upon those in ANZS 11704 Clause 2.5.6.2

        Slab.Frequency = 18 / Math.Sqrt(NS.defD)
        Dim UFdynm As Single ' Response factor based on recommendations of AISC Design Guide 11
        ' Frequency is set just above as 18/√NS.defD, so a defD of 9 gives 6. The ratio is the
        ' limit NFL over that frequency, so NFL 5 gives 0.83. A zero defD makes the frequency
        ' infinite and the ratio 0.
        UFdynm = lLoad.NFL / Slab.Frequency
        ufs.ll = UFdynm
        If ufs.ll > ufs.def Then
            ufs.def = ufs.ll
        End If
    End Sub


    Sub chkEuroFire(ByRef Fail As Boolean, ByRef FIL1 As Single, ByRef FIL2 As Single, _
                    ByRef SLW As Single, ByRef clearSpan As Single, ByRef slab_res3 As Aslab_member_check_base.pim_results_type)
        ' Checks fire capacity based upon Euro Code 1994-1-2 Annex G.
        'GG Fire Sections

        Dim myMn, myMp As Single    'Mn : -ve moment , Mp : +ve moment
        Dim UFfire As Single
        Dim ssname As String
        Dim _deck_details As ECFire.en_deck_detail
        Dim deck_h As Single
        Dim deck_t As Single
        Dim deck_ys As Single
        Dim deck_wtr As Single
        Dim deck_wcr As Single
        Dim deck_t1 As Single
        Dim decktyp As Single ' actually refers to period requirement here
        Dim slabtyp As Single
        Dim slabh As Single
        Dim mesh_A As Single
        Dim bar_dia As Single
        Dim deck_py As String
        Dim mesh_py As Single
        Dim fc As Single
        Dim ef1, ef2 As Single
        Dim Fp, Fp1 As Single
        Dim st As Integer = 1
        Dim i As Integer

        ' Fail is reset and never set to True in this method.
        Fail = False     ' Eurocode Fire Code not yet sufficiently advanced to trust results.
        Out_fibre = False

        ' Multiple spans reuse the first span length for the second.
        If SpanType = spanType_index.stMULTIPLE Then
            SPAN2 = SPAN1
        End If

        ' Fire spans are in millimetres less the support width, with at least 150 mm deducted. A 4
        ' m span on a 100 mm support gives 3850.
        clearSpan = SPAN - (SupWidth / 1000)
        If SupWidth < 150 Then
            Fire.Span1 = SPAN1 * 1000 - 150
            Fire.Span2 = SPAN2 * 1000 - 150
        Else
            Fire.Span1 = SPAN1 * 1000 - SupWidth
            Fire.Span2 = SPAN2 * 1000 - SupWidth
        End If
        clearSpan = SPAN - (SupWidth / 1000)

        ' For the 225 mm deck, the effective span adds half of support plus bearing width at end
        ' continuity, or the bearing width otherwise. Other decks deduct up to 0.15 m from the
        ' span. The result is never allowed to exceed the span.
        If Deck.h = 225 Then
            If Slab.continuity = en_SlabContinuity.scEnd Then
                Fire.Leff = clearSpan + ((SupWidth + Deck.bearingW) / 2) / 1000
            Else
                Fire.Leff = clearSpan + (Deck.bearingW) / 1000
            End If
        Else
            Fire.Leff = SPAN - (Math.Min(SupWidth / 1000, 0.15))

        End If
        Fire.Leff = Math.Min(Fire.Leff, SPAN)
        Dim Leff As Single = Fire.Leff

        Fire.clearSpan = clearSpan

        Dim Mp1 As Double
        Dim ys_arr As New ArrayList
        Dim Mnet_obj As New PRISAVIA.lorvaraANZSSupportCalcs.lorvara_cls_utils
        ' runPIMethod analyses the fire combination into slab_res3. The applied fire moment is the
        ' largest design moment in it. The same scratch variables receive several outputs, which
        ' are not used afterwards.
        Call ANZSController.runPIMethod(en_load_combination.ECB_Fire, slab_res3, Mp1, ys_arr, ys_arr, ys_arr, Mp1, Mp1)
        Fire.Ma = Mnet_obj.get_maximum_of_arrayList(slab_res3.M_des)

        fc = 0.85 * Slab.fck
        barpy = Bar.py
        mesh_py = Mesh.py
        ' Both effective factors start at 0.5 and may be lowered once after the first pass.
        ef1 = 0.5
        ef2 = 0.5
        i = 1

        ' The loop runs at most twice. The first pass may adjust one factor and set st to 2, which
        ' forces an exit on the next pass.
        Do
            If typeofdeck = typeofdeck_index.Shallow_Deck Then
                ssname = Deck.Name
                deck_h = Deck.h
                deck_ys = Deck.st
                deck_wtr = Deck.wtr
                deck_wcr = Deck.wcr
                deck_t1 = deck_ys - deck_wcr
                ' Detail A is used when crest and trough together exceed the pitch, and detail B
                ' otherwise.
                If (Deck.wcr + Deck.wtr) > Deck.st Then
                    _deck_details = ECFire.en_deck_detail.detA
                Else
                    _deck_details = ECFire.en_deck_detail.detB
                End If

                deck_t = Deck.t
                decktyp = Fire.prd
                slabtyp = Slab.type
                slabh = Slab.h
                mesh_A = Mesh.A
                cover = Mesh.cover
                bar_dia = Bar.dia
                barpos = Bar.yr
                ' The deck yield is capped at its fire maximum. The propping flag becomes "y" or
                ' "n" for the fire routine.
                deckpy = Math.Min(Deck.py, Deck.pyFireMax)

                If Deck.Prop = 0 Then
                    deck_py = "n"
                Else
                    deck_py = "y"
                End If

                'call the shallow deck fire calculation from the ECFire module.
                If Fire.prd > 30 Then     'put in a rule of thumb here.
                    ' Fire capacity is computed only for periods over 30. Otherwise Ma 0 and Mr 1
                    ' give a fire utilisation of 0.
                    ECFire.EuroFireShallow(ssname, deck_h, deck_ys, deck_wtr, deck_wcr, deck_t1, _deck_details,
                                                            deck_t, decktyp, slabtyp, slabh, mesh_A, cover,
                                                            bar_dia, barpos, barpy, mesh_py, fc,
                                                            deckpy, deck_py, myMp, myMn, ef1, ef2)

                    Fire.Msag = myMp
                    Fire.Mhog = myMn
                    ' Single spans under the fibre or standard method take the sagging capacity as
                    ' the resistance.
                    If (Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Fibre_Method Or
                         Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Standard_Method) _
                        And Slab.continuity = en_SlabContinuity.scSingle Then
                        Fire.Mr = myMp
                    End If

                    ' At end continuity, Mr = (16S + √(256S² − 64Mn²))/32 with S = Mp + Mn/2. For
                    ' example, Mp 10 and Mn 8 give S 14 and (224 + 214.7)/32 ≈ 13.7.
                    If Slab.continuity = en_SlabContinuity.scEnd Then
                        'Three point bending with max moment -ve on right side.
                        Fire.Mr = (16 * (myMp + (myMn / 2)) +
                                    Math.Sqrt(256 * (myMp + (myMn / 2)) ^ 2 - 64 * myMn ^ 2)) / 32

                    End If

                    ' Internal spans add the sagging and hogging capacities, so 10 + 8 gives 18.
                    If Slab.continuity = en_SlabContinuity.scInternal Then
                        Fire.Mr = myMp + myMn

                    End If
                Else
                    Fire.Ma = 0
                    Fire.Mr = 1
                End If
            Else
                ' Deep decks have capacity routines only for heights 225 and 210. Any other height
                ' leaves myMp at its earlier value, which is 0 on the first pass.
                fc = 0.85 * Slab.fck
                barpy = Bar.py
                slabh = Slab.h
                slabtyp = Slab.type
                bar_dia = Bar.dia
                If Deck.h = 225 Then
                    Call ECFire.EuroFire225(fc, barpy, slabh, slabtyp, bar_dia, myMp)
                ElseIf Deck.h = 210 Then
                    Call ECFire.EuroFire210(fc, barpy, slabh, slabtyp, bar_dia, myMp)
                End If
                Fire.Msag = myMp
                Fire.Mhog = 0
                Fire.Mr = myMp
            End If

            ' When Mr is 0, the assertion fires in debug builds and UFfire keeps its previous
            ' value.
            If Fire.Mr <> 0 Then
                UFfire = Fire.Ma / Fire.Mr
            Else
                Debug.Assert(False)
            End If

            ufs.mm = UFfire

            ' Uplift stays at −99 unless there is end continuity. Equal spans give −1. Otherwise
            ' the spare hogging capacity over the shorter span is divided by that span and floored
            ' at 0. For example, FIL 5, SLW 3 and ls 4 need 8·16/2 = 64, so Mn 80 gives 4.
            Fire.upLift = -99
            If Slab.continuity = en_SlabContinuity.scEnd Then
                If SPAN1 = SPAN2 Then
                    Fire.upLift = -1
                Else
                    Dim wu_kNm, ls, Mhogreq As Single
                    wu_kNm = FIL + SLW
                    ls = Math.Min(SPAN1, SPAN2)
                    Mhogreq = wu_kNm * ls ^ 2 / 2
                    Fire.upLift = (myMn - Mhogreq) / ls
                    Fire.upLift = Math.Max(0, Fire.upLift)
                End If
            End If

            ' ufs.Fire keeps the largest ratio across passes and across calls.
            ufs.Fire = Math.Max(ufs.mm, ufs.Fire)

            ' On the first pass, a resistance above the hogging capacity lowers ef1 to max(0.7,
            ' Mn/Mr) − 0.4: Mr 13.7 with Mn 8 gives 0.3. Failing that, if 9Mr/16 exceeds the
            ' sagging capacity, ef2 is lowered the same way. Otherwise the loop ends.
            If st = 1 Then
                'now adjust the effective factors according to the resultant analysis
                If Fire.Mr > myMn Then
                    Fp1 = MAX(0.7, myMn / Fire.Mr)
                    ef1 = Fp1 - 0.4
                    st = i + 1

                ElseIf ((9 * Fire.Mr / 16) > myMp) Then
                    Fp = MAX(0.7, myMp / (9 * Fire.Mr / 16))
                    ef2 = Fp - 0.4
                    st = i + 1

                Else
                    'stop when both moments are within capacity
                    Exit Do
                End If

            Else
                Exit Do
            End If

            i += 1
        Loop
    End Sub
End Module
