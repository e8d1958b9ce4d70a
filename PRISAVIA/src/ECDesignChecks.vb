' Eurocode design checks for a composite slab cast on profiled steel decking, written as module
' procedures that read and write shared program state (Deck, Slab, Bar, Mesh, lLoad, Europsf and
' the fields CS, NS and Punch) instead of returning values. Each check converts its inputs to the
' units that an EC_slab_section_check or EC3_EC4Controller routine expects, calls that routine,
' and converts the results back. It then stores a utilisation in a field of ufs and raises ufs.cs,
' ufs.ns, ufs.def or ufs.Fire, so those fields hold the worst result so far. Most checks branch on
' conStage, where 1 is the construction stage. Call order matters: the second-stage branch of
' chkBM sets NS.Va1_EC, NS.Va2_EC, NS.Lv1_EC, NS.Lv2_EC and NS.udlT, which chkShearBond, chkV and
' chkPunchShear read, and chkWebCrush rewrites Deck.Pw, which chkWCandBM and chkCSDeflection then
' use as the web resistance.
#Region "Imports"

Imports PRISAVIA.dorsaRix
Imports PRISAVIA.dorsaRix.ECFire
Imports PRISAVIA.lorvaraEurocodeTypes.slab
Imports PRISAVIA.lorvaraEurocodeSupportCalcs
Imports PRISAVIA.lorvaraEurocodeTypes.slab.types
Imports MB.Tools


#End Region

''' <summary>
''' The module has no state of its own, so every check depends on the shared fields being filled
''' before it is called and leaves its results in those fields.
''' </summary>
Module ECDesignChecks

#Region "Web crushing ec3"
    ''' <summary>
    ''' Web crushing at the supports: the routine builds web geometry and bearing data in metres and
    ''' newtons, asks the section check for two candidate resistances and their utilisations, stores
    ''' the chosen utilisation in ufs.cc, and writes the matching resistance back to CS.Pw and
    ''' Deck.Pw in kN.
    ''' </summary>
    Public Sub chkWebCrush(ByRef Fail As Boolean, ByRef strix As String)
        'see prg 9.7.1
        Dim uf As Single, ua As Single, ub As Single, uc As Single, ud As Single
        Dim ue As Single, ug As Single, uh As Single, ui As Single, uj As Single
        Dim a As Single, b As Single, c As Single, d As Single
        Dim ds As Single, Ap As Single, dc As Single, db As Single
        Dim z As Single

        calcGeomData(Ap, ds, dc, db, z) 'for critical flange deck - just use the first deck object

        Dim bslab As Single, tp As Single, Rfp As Single
        Dim tslab As Single
        tp = Deck.py
        tslab = Deck.t
        bslab = 2.5 * tslab
        Rfp = Deck.Em * 1000

        Dim EC_slab_sec As EC_slab_section_check = New EC_slab_section_check 'assigning  EC_slab_section_check to obj 

        ' The counter is the product of (Deck.Prop + 1) and SpanType. With Prop = 0 and SpanType =
        ' 1 it is 1, and a nonzero Prop or a SpanType of 2 makes it at least 2. Only a counter of
        ' 1 selects CS.RLP below and allows the Pwmax choice at the end.
        Dim SS_Counter As Integer = ((Deck.Prop + 1) * SpanType) 'deck properties and span types (1-2)
        Dim VAMW_CHK As Double = 0
        Dim VAW_CHK As Double = 0
        ' Both values are in N. VAW_CHK is the gap between the magnitudes of the two reactions:
        ' for example, 12.0 kN and 9.5 kN give 2500 N.
        VAMW_CHK = Math.Abs(CS.VaMWMaxReac * 1000.0) 'check Va value if we take the maximum reaction 
        VAW_CHK = Math.Abs(Math.Abs(CS.VaMWMaxReac * 1000.0) - Math.Abs(CS.VaWMaxReac * 1000.0))

        Dim RLP_Chk As Double = Double.NaN
        ' Unlike the two values above, the reaction used for a counter other than 1 keeps its
        ' sign.
        If SS_Counter = 1 Then RLP_Chk = CS.RLP * 1000 Else RLP_Chk = CS.VaWMaxReac * 1000

        ' Lengths go from mm to m. The 1e6 and 1e9 factors bring the yield strength and the
        ' modulus to N/m², the units that the section-check routine takes.
        Dim ir1 As Double = Deck.intRadius / 1000
        Dim tp1 As Double = Deck.t / 1000
        Dim wcr1 As Double = Deck.WCC * 1000
        Dim hp1 As Double = (Deck.h - Deck.t) / 1000
        Dim gamM01 As Double = Europsf.gamm1
        Dim fyp1 As Double = Deck.py * 1000000.0
        Dim Rfp1 As Double = Deck.Em * 1000000000.0
        Dim bout As Double
        ' The bearing width is the support width for an unpropped deck and the prop width
        ' otherwise, converted to metres.
        If Deck.Prop = 0 Then
            bout = SupWidth / 1000
        Else
            bout = propWidth / 1000
        End If
        'in concrete values are in mm and different in formula tools 
        Dim Pwmin As Double
        Dim Pwmax As Double
        Dim lessCompactThan_class2_FLAG As Boolean = False
        Dim str As String = String.Empty
        Dim ua1 As Double
        Dim ub1 As Double
        'web size
        Dim wc As Double = (Deck.st - Deck.wcr + Deck.wtr) / 2 / 1000
        Dim wnclfortheta As Double = Deck.st - Deck.wcr
        Dim theta As Double
        ' The web angle is the arctangent of the web height (h - t) over its horizontal run. When
        ' st - wcr is less than wtr, the run is half the shortfall, and dividing by 2000 both
        ' halves it and converts mm to m. Otherwise the run is wc - wtr.
        If wnclfortheta < Deck.wtr Then
            Dim wnclforarctan As Double = (Deck.wtr - wnclfortheta) / 2000
            theta = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (wnclforarctan))
        Else
            ' With h = 60 and t = 1 and the values above, the run is 0.16 - 0.12 = 0.04 m and
            ' atan(0.059 / 0.04) gives about 55.9 degrees. If st - wcr equals wtr the run is zero,
            ' the double division gives infinity, and the angle becomes 90 degrees.
            theta = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (wc - (Deck.wtr / 1000)))
        End If
        theta = theta * 180 / Math.PI
        Dim Ra As Double
        Dim RA1 As Double
        Dim wc1 As Double
        ' Deck.Pw feeds Ra here and is overwritten at the end of this routine, so a second call
        ' starts from the resistance chosen by the first.
        Ra = Deck.Pw * 1000
        ' Example: h = 60 and t = 1 give 1.5 * 59 / 1000 = 0.0885 m.
        wc1 = 1.5 * (Deck.h - Deck.t) / 1000 'This value in spreadsheet was c=100mm
        RA1 = Deck.st / 1000

        ' The call fills Pwmin, Pwmax, ua1, ub1, the class flag and str by reference, and receives
        ' strix for its report text.
        Call EC_slab_sec.EC_CS_slab_crushing_crippling_buckling_resist_Cross_section(RLP_Chk, VAMW_CHK, VAW_CHK, ir1, tp1, RA1, wc1, gamM01, SS_Counter, wcr1, Ra, hp1, theta, bout, fyp1, Rfp1, Pwmin, Pwmax, lessCompactThan_class2_FLAG, str, ua1, ub1, strix)
        ' When the counter is 1 and either WCC or Pw is nonzero, the smaller utilisation wins, and
        ' the resistance that goes with it (Pwmax with ub1, Pwmin with ua1) is kept. Every other
        ' case takes ua1 and Pwmin. Resistances are divided by 1000 to return them to kN.
        If (SS_Counter = 1 And (Deck.WCC <> 0 Or Deck.Pw <> 0)) Then
            If ub1 < ua1 Then
                ufs.cc = ub1
                CS.Pw = Pwmax / 1000
                Deck.Pw = Pwmax / 1000
            Else
                ufs.cc = ua1
                CS.Pw = Pwmin / 1000
                Deck.Pw = Pwmin / 1000
            End If
        Else
            ufs.cc = ua1
            CS.Pw = Pwmin / 1000
            Deck.Pw = Pwmin / 1000
        End If

        ' ufs.cs only ever rises, keeping the worst construction-stage utilisation across checks.
        If ufs.cs < ufs.cc Then ufs.cs = ufs.cc
    End Sub

#End Region '/Web crushing

#Region "EC3 BM"
    ''' <summary>
    ''' Bending: at conStage 1 the routine forms moment-over-resistance ratios from CS values. In
    ''' the other stage it runs the PI method for two load combinations, stores the shear, moment
    ''' and shear-span data that later checks read from NS, and copies the governing combination's
    ''' section results into Deck and NS.
    ''' </summary>
    Public Sub chkBM(ByRef Fail As Boolean, _
                     ByRef Ap As Single, ByRef dc As Single, ByRef ds As Single, _
                     ByRef dsd As Single, ByRef Abpm As Single, ByRef db As Single, _
                     ByRef z As Single, ByRef fc As Single, ByRef UF As Single, _
                     ByRef strix As String, ByRef slab_res1 As Aslab_member_check_base.pim_results_type, _
                     ByRef slab_res2 As Aslab_member_check_base.pim_results_type, Optional ByVal nospans As Integer = -1)


        Dim ua As Single, ub As Single, uc As Single, ud As Single, ue As Single
        Dim a As Single, b As Single, c As Single
        Dim geomB As Single, geomC As Single, geomE As Single
        If conStage = 1 Then
            'positive in critical flange         
            a = CS.MrP / Europsf.gamm0
            b = CS.MrN / Europsf.gamm0
            c = CS.Map / a

            strix = strix & "***  CS, Check bending in critical flange due to positive moment" & vbLf
            strix = strix & "MrP        = " & CStr(a) & vbLf
            strix = strix & "UFp        = " & CStr(c) & vbLf
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then
                ub = CS.ManW / b
            Else
                ub = CS.ManW / b
            End If
            ' UF, aaN and aaNResidual all take the hogging ratio, and aa is the larger of the
            ' sagging and hogging ratios.
            UF = ub
            ufs.aaP = c
            ufs.aaN = UF
            ufs.aaNResidual = ub

            ufs.aa = Math.Max(c, ub)
            If ufs.cs < ufs.aa Then ufs.cs = ufs.aa

        Else
            ' calcGeomData fills its arguments by position, so here the first output lands in Ap
            ' and the fourth in ds. dsd copies ds, so both outputs report the same depth.
            Call calcGeomData(Ap, geomB, geomC, ds, geomE)    'deck data defined for each span
            dsd = ds
            ' For a deep deck the computed area and depth are replaced by fixed expressions, and
            ' dsd is updated again to follow ds.
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                'Ap for Deep Deck (value should not be changeable by user ...)
                Ap = Deck.Ape * Deck.t / 1.21
                ds = Slab.h - 105
                dsd = ds
            End If
            Abpm = Bar.Apm
            ' db is the slab depth less Bar.yr.
            db = Slab.h - Bar.yr

            'Critical part Deck Properties
            Dim fi As Double = Double.NaN
            Dim xpl As ArrayList = Nothing
            Dim M_pls As ArrayList = Nothing
            Dim Ncfs As ArrayList = Nothing
            Dim udlT_ec1 As Single
            Dim Vmax1 As Double
            Dim sci1 As lorvara_cls_utils = New lorvara_cls_utils


            ' runPIMethod fills slab_res1 with arrays sampled along the span and returns fi for
            ' load combination 1, along with the factored UDL and Vmax1. fi is compared with the
            ' second combination's value further down.
            EC3_EC4Controller.runPIMethod(en_load_combination.EC_lc1, slab_res1, fi, xpl, M_pls, Ncfs, udlT_ec1, Vmax1)
            Dim fi1 As Double = fi


            NS.udlT_ec1 = udlT_ec1
            ' Va1_EC is the largest shear magnitude of either sign. Example: V_des running from
            ' -14.2 to 12.5 gives 14.2.
            NS.Va1_EC = sci1.get_maximum_of_arrayList(slab_res1.V_des)
            NS.Va1_EC = Math.Max(Math.Abs(sci1.get_minimum_of_arrayList(slab_res1.V_des)), Math.Abs(NS.Va1_EC))
            ' UF_max_indx selects one position, and the moment, plastic depth, lever arm, force
            ' and resistance are all read at that same position.
            NS.Map1_EC = slab_res1.M_des(slab_res1.UF_max_indx)
            NS.Av1_EC = Vmax1
            ' The shear span is |Av / Va| but never less than a quarter of the effective span.
            ' Example: Av = 20, Va = 16 and Leff = 4 give max(1.25, 1.0) = 1.25. A zero Va gives
            ' an infinite or NaN ratio, and Math.Max passes it on.
            NS.Lv1_EC = Math.Max(Math.Abs(NS.Av1_EC / NS.Va1_EC), Slab.Leff / 4) 'clause 9.7.7
            'critical part design
            Dim dc1 As Double = slab_res1.xpl(slab_res1.UF_max_indx) * 1000
            Dim z1 As Double = slab_res1.z(slab_res1.UF_max_indx) * 1000
            Dim Fcon1 As Double = slab_res1.Ncf(slab_res1.UF_max_indx)
            Dim MrP1 As Double = slab_res1.M_plRd(slab_res1.UF_max_indx)

            Dim fi2 As Double = Double.NaN
            Dim xpl2 As ArrayList = Nothing
            Dim M_pls2 As ArrayList = Nothing
            Dim Ncfs2 As ArrayList = Nothing
            Dim udlT_ec2 As Single
            Dim Vmax2 As Double

            EC3_EC4Controller.runPIMethod(en_load_combination.EC_lc2, slab_res2, fi2, xpl2, M_pls2, Ncfs2, udlT_ec2, Vmax2)
            Dim fi22 As Double = fi2


            NS.udlT_ec2 = udlT_ec2
            NS.Va2_EC = sci1.get_maximum_of_arrayList(slab_res2.V_des)
            NS.Va2_EC = Math.Max(Math.Abs(sci1.get_minimum_of_arrayList(slab_res2.V_des)), Math.Abs(NS.Va2_EC))
            NS.Map2_EC = slab_res2.M_des(slab_res2.UF_max_indx)
            NS.Av2_EC = Vmax2
            NS.Lv2_EC = Math.Max(Math.Abs(NS.Av2_EC / NS.Va2_EC), Slab.Leff / 4)
            'critical part design
            Dim dc2 As Double = slab_res2.xpl(slab_res2.UF_max_indx) * 1000
            Dim z2 As Double = slab_res2.z(slab_res2.UF_max_indx) * 1000
            Dim Fcon2 As Double = slab_res2.Ncf(slab_res2.UF_max_indx)
            Dim MrP2 As Double = slab_res2.M_plRd(slab_res2.UF_max_indx)

            ' The UDL kept is the larger of the two combinations' factored loads.
            NS.udlT = Math.Max(NS.udlT_ec1, NS.udlT_ec2)
            'check which UF is max
            If fi1 > fi22 Then
                'then calc is with EC_PI1
                NS.Map = NS.Map1_EC
                Deck.dc = dc1
                Deck.z = z1
                Deck.Fcon = Fcon1
                NS.MrP = MrP1
                ufs.ff = fi1

            Else
                'then calc is with EC_PI2
                NS.Map = NS.Map2_EC
                Deck.dc = dc2
                Deck.z = z2
                Deck.Fcon = Fcon2
                NS.MrP = MrP2
                ufs.ff = CSng(fi22)
            End If
            ' ufs.ns holds the worst second-stage utilisation across checks.
            If ufs.ns < ufs.ff Then ufs.ns = ufs.ff
        End If
    End Sub
#End Region '/BM

#Region "EC3 ShearBond"
    ''' <summary>
    ''' Longitudinal shear, done only when Deck.LongShearMeth is mk. The routine converts deck, stud
    ''' and concrete data to SI, gets two shear resistances for the two load combinations from the
    ''' section check, removes a dead-load share from the design shears on unpropped decks, and
    ''' keeps the combination with the higher ratio.
    ''' </summary>
    Public Sub chkShearBond(ByRef Fail As Boolean, ByRef UF As Single, ByRef strix As String)

        Dim ua As Single, ub As Single, ud As Single
        Dim a As Single, b As Single, c As Single

        Dim d As Single, dc As Single, ds As Single, db As Single
        Dim M_des As Single, V_bar As Single, M_bar As Single, V_stud As Single
        If Deck.LongShearMeth = en_longShearMeth.mk Then
            'calc section properties 
            Call calcGeomData(c, d, dc, ds, db)
            Dim Abpm As Single = Bar.Apm
            Dim dbar As Single = Slab.h - Bar.yr
            M_des = 0
            V_bar = 0
            V_stud = 0
            'critical part Deck Properties
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                'Ap for Deep Deck (value should not be changeable by user ...)
                c = Deck.Ape * Deck.t / 1.21
                ds = Slab.h - 105
            End If

            Dim Lcred As Single = Slab.Leff
            ' When there are no ALL or ALR loads, NS.Lv is reset to a quarter of the effective
            ' span. Otherwise it keeps its previous value.
            If NUMALL = 0 And NUMALR = 0 Then
                NS.Lv = Lcred / 4
            End If

            a = NS.Lv * 1000

            Dim VS As Single, VS1 As Single
            Dim hs As Double
            Dim EC_slab_sec As EC_slab_section_check = New EC_slab_section_check 'assigning  EC_slab_section_check to obj 

            hs = Deck.h / 1000
            Dim es As Double = Stud.dia / 1000
            ' The expression is algebraically (st - wcr + wtr) / 2, the width used in the web
            ' checks. Example: 300, 100 and 120 give (120 + 40) / 1000 = 0.16 m.
            Dim be As Double = (Deck.wtr + (Deck.st - Deck.wtr - Deck.wcr) / 2) / 1000

            ' Unlike the other widths, wc stays in mm, so be is converted only where it is
            ' reassigned.
            Dim wc As Single = (Deck.st - Deck.wcr)  'calculate the web size
            If wc < Deck.wtr Then
                be = wc / 1000
            End If

            Dim t As Double = Deck.t / 1000
            Dim fyp As Double = Deck.py * 1000000 'EC3 is N/m2
            Dim fck As Double = Slab.fck * 1000000 'conversion to N/m2
            Dim dudx As Double = 450 * 1000000 'in spreadsheet value is at 450
            Dim gamaVS As Double = Europsf.gamma_VS
            Dim Ecm As Double = Slab.Ecm * 1000000000.0  'conversion to N/m2
            Dim bout As Double = ds / 1000
            Dim Mr As Double = Deck.Mr * 1000000
            Dim kr As Double = Deck.Kr * 1000000
            ' The 1e6 divisor is the same area scaling applied to Ap1 in chkV.
            Dim Rs As Double = c / 1000000
            ' These shear spans come from the second-stage branch of chkBM, which must have run
            ' first.
            Dim Lc1 As Double = NS.Lv1_EC 'as per EC3
            Dim Lc2 As Double = NS.Lv2_EC 'as per EC3
            Dim dhReal1 As Double = Double.NaN
            Dim dhReal As Double = Double.NaN

            ' The two resistances come back in N, paired with Lc1 and Lc2, and the call also fills
            ' rslt_intermediate.
            EC_slab_sec.EC_NS_slab_Longitudinal_shear(Stud.No, Stud.Use, hs, es, be, t, fyp, fck, dudx, gamaVS, Ecm, bout, Mr, kr, Rs, Lc1, Lc2, dhReal1, dhReal, rslt_intermediate)
            VS = dhReal1 / 1000.0 'kN
            VS1 = dhReal / 1000.0
            ' On an unpropped deck, half the span's share of dld + dlc + reinft is taken off each
            ' shear. Example: a sum of 3 with Lcred = 4 removes 6, so 20 becomes 14.
            If Deck.Prop <> 0 Then
                NS.Vas1_EC = NS.Va1_EC
                NS.Vas2_EC = NS.Va2_EC
            Else
                NS.Vas1_EC = NS.Va1_EC - 1 * (lLoad.dld + lLoad.dlc + lLoad.reinft) * 0.5 * Lcred * 1
                NS.Vas2_EC = NS.Va2_EC - 1 * (lLoad.dld + lLoad.dlc + lLoad.reinft) * 0.5 * Lcred * 1
            End If

            ' Each shear is divided by the resistance for its own combination, and a zero
            ' resistance gives an infinite ratio.
            Dim uf1 As Single = NS.Vas1_EC / VS
            Dim uf2 As Single = NS.Vas2_EC / VS1
            UF = Math.Max(uf1, uf2)

            ' A tie goes to combination 1 here, the opposite of the tie rule in chkBM.
            If uf1 >= uf2 Then
                NS.VS = VS
                NS.V_deck = VS
                NS.Lv = NS.Lv1_EC
                NS.Vas = NS.Vas1_EC
            Else
                NS.VS = VS1
                NS.V_deck = VS1
                NS.Lv = NS.Lv2_EC
                NS.Vas = NS.Vas2_EC
            End If

            ufs.gg1 = uf1
            ufs.gg2 = uf2
            ufs.gg = Math.Max(uf1, uf2)

            'assigning values to conform with ws calcs
            NS.V_bar = V_bar
            NS.M_bar = M_bar
            NS.V_stud = V_stud

            If ufs.ns < ufs.gg Then ufs.ns = ufs.gg
        Else 'we use eurocode but we dont need to check because minimum dovetail profile
            ' With any other method the shear-bond utilisation is zero and ufs.ns is left
            ' unchanged.
            ufs.gg = 0
        End If

    End Sub
#End Region '/shear-bond

#Region "EC3 V"
    ''' <summary>
    ''' Vertical shear: at conStage 1 the controller returns the resistance and utilisation
    ''' directly. In the other stage the rib width bR is derived, and both load combinations are
    ''' checked either with the bar-based Dutch model or with the standard routine. The governing
    ''' combination's results are copied into NS, ufs.hh and rslt_intermediate.
    ''' </summary>
    Public Sub chkV(ByRef Fail As Boolean, ByRef bR As Single, ByRef ds As Single, _
                     ByRef v As Single, ByRef vc As Single, ByRef VRc As Single, _
                     ByRef VRp As Single, ByRef UF As Single, ByRef strix As String)

        Dim ua As Single, ub As Single, uc As Single, ud As Single
        Dim ue As Single, ug As Single, uh As Single, ui As Single
        Dim a As Single, b As Single, c As Single, d As Single
        Dim SC As Single = (Deck.Prop + 1) * SpanType
        Dim Ap As Single, dc As Single, db As Single, ys As Single
        Call calcGeomData(Ap, dc, db, ds, ys)

        Dim z As Single, Em1 As Single = Deck.Em * 1000
        z = Deck.h / (Math.Sqrt((ys) ^ 2 + (Deck.h) ^ 2)) 'calculate the cosinus of the angle 

        If conStage = 1 Then
            Dim Ratio_pwv As Single
            Dim Q_N As Double = Double.NaN
            ' Q_N comes back in N and is divided by 1000 to give kN, and the same value is copied
            ' to Deck.Vr.
            Call EC3_EC4Controller.ShearResistance_EC(SC, Ratio_pwv, Q_N, UF)

            CS.Vr = Q_N / 1000 'kN
            Deck.Vr = CS.Vr

            ufs.bb = UF
            If ufs.cs < ufs.bb Then ufs.cs = ufs.bb
        Else 'conStage 2
            Dim hs As Single
            'web size          

            If Deck.wcr + Deck.wtr > Deck.st Then
                bR = MIN(Deck.st - Deck.wcr, Deck.wtr)
            Else
                bR = (Deck.st - Deck.wcr + Deck.wtr) / 2
            End If

            hs = Slab.h
            'Critical part Deck Properties
            a = Deck.h
            b = Bar.Apm
            c = Slab.h - Bar.yr
            d = ds
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                'Ap for Deep Deck (value should not be changeable by user ...)
                Ap = Deck.Ape * Deck.t / 1.21
                ds = Slab.h - 105
                d = ds
            End If

            Dim bt As Double = Deck.wtr / 1000
            Dim bc As Double = Deck.st / 1000
            ' hp is the slab depth less Deck.yp, in metres.
            Dim hp As Double = (Slab.h - Deck.yp) / 1000
            Dim Ap1 As Double = Deck.Ape / 1000000
            Dim gam_C As Double = Europsf.gamc
            Dim fck As Double = Slab.fck * 1000000
            ' Both design shears come from chkBM and are converted from kN to N.
            Dim VEd As Double = NS.Va1_EC * 1000 'due to distributed load
            Dim VEd2 As Double = NS.Va2_EC * 1000
            Dim VRd_p As Double
            Dim MRd_p As Double
            Dim VRd_p2 As Double 'due to propped load
            Dim MRd_p2 As Double
            Dim EC_slab_sec As EC_slab_section_check = New EC_slab_section_check 'assigning  EC_slab_section_check to obj 
            Dim rondi As Double = -1
            Dim intermed_res1 As Types_base.rslt_int
            Dim intermed_res2 As Types_base.rslt_int
            ' rondi is 0 for shallow decks and a fixed value otherwise, and it is passed only to
            ' the standard routine.
            If (typeofdeck = typeofdeck_index.Shallow_Deck) Then
                rondi = 0
            Else
                rondi = 39460
            End If

            ' The Dutch model needs a shallow deck with wcr + wtr no greater than st. The test
            ' below also requires a nonzero bar diameter and the option to be switched on.
            Dim isDutchModelApplicable As Boolean = IIf((Deck.wcr + Deck.wtr <= Deck.st) And ((typeofdeck = typeofdeck_index.Shallow_Deck)), True, False)

            If (isDutchModelApplicable And (Bar.dia <> 0) And AnOptions.UseDutchVericalShearModel) Then 'run dutch method

                Call EC_slab_sec.EC_NS_slab_Shear_resist_Cross_section_WithBars(Deck.wtr, Deck.st, Deck.wcr, Deck.h, Deck.t, Deck.py, Slab.h, Mesh.cover, Mesh.dia, Mesh.A,
                                                         Bar.yr, Bar.Apm, gam_C, fck, VEd, VRd_p, MRd_p, strix, intermed_res1)

                Call EC_slab_sec.EC_NS_slab_Shear_resist_Cross_section_WithBars(Deck.wtr, Deck.st, Deck.wcr, Deck.h, Deck.t, Deck.py, Slab.h, Mesh.cover, Mesh.dia, Mesh.A,
                                                         Bar.yr, Bar.Apm, gam_C, fck, VEd2, VRd_p2, MRd_p2, strix, intermed_res2)

                Dim intermed_res As Types_base.rslt_int
                ' The combination with the larger MRd_p value governs, and a tie goes to
                ' combination 2. That value becomes ufs.hh, and its VEd and VRd, in kN, go to
                ' NS.Va and NS.Vr.
                If (MRd_p > MRd_p2) Then
                    NS.Va = VEd / 1000 'kN
                    ufs.hh = MRd_p
                    NS.Vr = VRd_p / 1000    'kN    
                    intermed_res = intermed_res1
                Else
                    NS.Va = VEd2 / 1000 'kN
                    ufs.hh = MRd_p2
                    NS.Vr = VRd_p2 / 1000    'kN    
                    intermed_res = intermed_res2
                End If
                ' The Dutch path copies the full set of intermediate fields, including the mesh
                ' ones, so the report reflects the governing combination.
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.UseDutchVericalShearModel = True
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = intermed_res.EC_NS_slab_Shear_resist_Cross_section.bw
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = intermed_res.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = intermed_res.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = intermed_res.EC_NS_slab_Shear_resist_Cross_section.k
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = intermed_res.EC_NS_slab_Shear_resist_Cross_section.nu_min
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = intermed_res.EC_NS_slab_Shear_resist_Cross_section.rho_l
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc = intermed_res.EC_NS_slab_Shear_resist_Cross_section.V_Rdc
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.bw_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.C_Rdc_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.dp_mm_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.k_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.nu_min_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.rho_l_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh = intermed_res.EC_NS_slab_Shear_resist_Cross_section.V_Rdc_mesh
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.Vlu = intermed_res.EC_NS_slab_Shear_resist_Cross_section.Vlu
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.a = intermed_res.EC_NS_slab_Shear_resist_Cross_section.a
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.VRd_p = intermed_res.EC_NS_slab_Shear_resist_Cross_section.VRd_p

            Else
                'we use eurocode is not dutch method            


                Call EC_slab_sec.EC_NS_slab_Shear_resist_Cross_section(bt, bc, hp, Ap1, gam_C, fck, VEd, VRd_p, MRd_p, strix, intermed_res1, rondi)

                Call EC_slab_sec.EC_NS_slab_Shear_resist_Cross_section(bt, bc, hp, Ap1, gam_C, fck, VEd2, VRd_p2, MRd_p2, strix, intermed_res2, rondi)

                ' The standard path copies only six fields. Any other field of rslt_intermediate
                ' keeps whatever an earlier run left in it.
                rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.UseDutchVericalShearModel = False

                If (MRd_p > MRd_p2) Then
                    NS.Va = VEd / 1000 'kN
                    ufs.hh = MRd_p
                    NS.Vr = VRd_p / 1000    'kN

                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.bw
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.k
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.nu_min
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = intermed_res1.EC_NS_slab_Shear_resist_Cross_section.rho_l

                Else
                    NS.Va = VEd2 / 1000 'kN
                    ufs.hh = MRd_p2
                    NS.Vr = VRd_p2 / 1000    'kN    

                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.bw = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.bw
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.C_Rdc = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.C_Rdc
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.dp_mm = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.dp_mm
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.k = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.k
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.nu_min = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.nu_min
                    rslt_intermediate.EC_NS_slab_Shear_resist_Cross_section.rho_l = intermed_res2.EC_NS_slab_Shear_resist_Cross_section.rho_l


                End If
            End If

            If ufs.ns < ufs.hh Then ufs.ns = ufs.hh

        End If
    End Sub
#End Region

#Region "EC3 PunchShear"
    ''' <summary>
    ''' Punching shear for the ALR and ALL point and patch loads. For each load the routine builds
    ''' the factored design shear and gets the resistance and ratio from the section check, writing
    ''' them into columns 6 to 12 of the load row. Loads at the same position are then merged, and
    ''' the row with the highest ratio across both sets supplies UF, FailLoad and the Punch results.
    ''' </summary>
    Public Sub chkPunchShear(ByRef ds As Single, ByRef W_total As Single, ByRef VS As Single, ByRef UF As Single, ByRef FailLoad As String, ByRef LoadType As Single, _
                             ByRef PunchVmax As Single, ByRef PunchVdes As Single, ByRef shearA As Single, ByRef strix As String)
        ufs.pp = 0
        Punch.shearA = 0
        Punch.punchVMax = 0
        Punch.punchVdes = 0
        Dim a As Single, ua As Single, ub As Single, b As Single, c As Single, d As Single, uc As Single, ud As Single
        Dim i As Single
        Dim gamQ As Single
        Dim PconvF As Single = 1000

        ' The reset above runs first, so when there are no loads ufs.pp and the zeroed Punch
        ' fields stay at zero, while the other Punch fields keep their values.
        If NUMALL = 0 And NUMALR = 0 Then Exit Sub 'added this to ignore checks when there is no loading added

        'calc section properties 
        Dim lp, z, Ap, dc As Single
        Call calcGeomData(Ap, lp, dc, ds, z)
        Dim dp As Single = ds
        Dim Ap1 As Single = Bar.Apm
        Dim Cy As Single
        Dim Cx As Single
        ' Example: Apm = 300, Slab.h = 130 and Deck.h = 60 give 300 / 700 = 0.43, which is above
        ' the 0.15 floor.
        Cy = Math.Max(0.15, Ap1 / (10 * (Slab.h - Deck.h))) 'conservative clause 9.7.8.1
        Cx = 0.15
        gamQ = Europsf.gamq
        For i = 1 To NUMALR
            Dim ex As Single = lLoad.ALR(i, 1)
            Dim ey As Single = lLoad.ALR(i, 2)
            Dim v As Single = lLoad.ALR(i, 3)
            Dim VX As Single = lLoad.ALR(i, 4)
            Dim VY As Single = ey
            Dim CircR As Single = 1000 'smaller would give more severe conditions
            Dim gamF As Single = 0
            ' Only the type "L" takes gamq. Any other value, including an empty string, takes
            ' gamg.
            If lLoad.ALRt(i) = "L" Then gamF = Europsf.gamq Else gamF = Europsf.gamg
            ' The UDL less the factored ilo is spread over ey, converted from mm to m, and a 1 m
            ' width. Example: udlT = 10, ilo = 1.5, gamQ = 1.5 and ey = 200 give 7.75 * 0.2 =
            ' 1.55, to which ex * gamF is added.
            Dim W_lu As Single = (NS.udlT - (lLoad.ilo * gamQ)) * 1 * ey / 1000 'udlT * 1m
            Dim W_e As Single = ex * 1 * gamF
            W_total = W_lu + W_e 'From PI method we get the UDL... not necessary to add qwk
            Dim EC_slab_sj As EC_slab_section_check = New EC_slab_section_check 'assigning  EC_slab_section_check to obj 
            Dim Ved_p As Double = W_total * 1000 'in N 

            Dim hs_p1 As Double = Deck.h / 1000
            Dim hs_p As Double = Slab.h / 1000
            Dim Ht_p As Double = (Slab.h - Deck.yp) / 1000
            ' For ALR loads the fifth and sixth arguments are a fixed 1 and ey in metres. For ALL
            ' loads the same positions take ey and x2 - x1.
            Dim phi_p As Double = 1
            Dim cmnl1 As Double = lLoad.ALR(i, 2) / 1000 'in m
            ' The same mesh area, converted from mm² to m², is passed for both directions.
            Dim rhol_in_BM_prb_y As Double = Mesh.A / 1000000.0 'mm2 to m2
            Dim rhol_in_BM_prb_x As Double = Mesh.A / 1000000.0 'mm2 to m2
            Dim fck_p As Double = Slab.fck * 1000000.0
            Dim Gamma_C_p As Double = Europsf.gamc
            Dim VRdc_p As Double 'in N
            Dim nudc_p As Double
            Dim rslt1 As Types_base.rslt_int
            Call EC_slab_sj.EC_NS_slab_Punching_shear(Ved_p, hs_p1, hs_p, Ht_p, phi_p, cmnl1, rhol_in_BM_prb_y, rhol_in_BM_prb_x, fck_p, Gamma_C_p, VRdc_p, nudc_p, strix, rslt1)

            ' Column 6 is the resistance and column 7 the design shear, both in kN. Column 8 is
            ' the ratio that decides the governing load, and columns 9 to 12 are scaled
            ' intermediate values kept for reporting.
            lLoad.ALR(i, 6) = VRdc_p / 1000.0
            lLoad.ALR(i, 7) = Ved_p / 1000.0
            lLoad.ALR(i, 8) = nudc_p
            lLoad.ALR(i, 9) = rslt1.EC_NS_slab_Punch_shear.nu_Rdmax / 1000000.0
            lLoad.ALR(i, 10) = rslt1.EC_NS_slab_Punch_shear.ShearA_conc * 1000000.0
            lLoad.ALR(i, 11) = (rslt1.EC_NS_slab_Punch_shear.nu_Rdc / 1000000.0)
            lLoad.ALR(i, 12) = (rslt1.EC_NS_slab_Punch_shear.ShearA_control * 1000000.0)

        Next i
        For i = 1 To NUMALR
            lLoad.ALRflg(i) = False
        Next i
        ' Rows with equal columns 2 and 4 are merged into the first of them. Its shear becomes the
        ' sum, its label grows (for example "1 and 3"), and its ratio is recomputed against its
        ' own resistance. Later rows are flagged so they do not start a group, but the selection
        ' loop below still reads their own ratios.
        For i = 1 To NUMALR
            If lLoad.ALRflg(i) = False Then
                lLoad.ALRc(i) = CStr(i)
                For b = i + 1 To NUMALR
                    If lLoad.ALR(i, 2) = lLoad.ALR(b, 2) Then
                        If lLoad.ALR(i, 4) = lLoad.ALR(b, 4) Then
                            lLoad.ALR(i, 7) = lLoad.ALR(i, 7) + lLoad.ALR(b, 7)
                            a = lLoad.ALR(i, 6)
                            lLoad.ALRc(i) = lLoad.ALRc(i) & " and " & CStr(b)
                            lLoad.ALRflg(b) = True
                            lLoad.ALR(i, 8) = lLoad.ALR(i, 7) / a
                        End If
                    End If
                Next b
            End If
        Next i
        ' The comparison is strict and starts from zero, so the first row wins a tie, and rows
        ' with a ratio of zero or less never replace the outputs. LoadType 2 marks an ALR load.
        For i = 1 To NUMALR
            If lLoad.ALR(i, 8) > ufs.pp Then
                ufs.pp = lLoad.ALR(i, 8)
                FailLoad = lLoad.ALRc(i)
                LoadType = 2
                PunchVmax = lLoad.ALR(i, 7)
                W_total = lLoad.ALR(i, 7)
                PunchVdes = lLoad.ALR(i, 6)
                UF = ufs.pp
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.ALR(i, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.ALR(i, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.ALR(i, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.ALR(i, 12)
            End If
        Next i
        For i = 1 To NUMALL
            Dim ex As Single = lLoad.ALL(i, 1)
            Dim ey As Single = lLoad.ALL(i, 2)
            Dim v As Single = lLoad.ALL(i, 3)
            Dim x1 As Single = lLoad.ALL(i, 4)
            Dim x2 As Single = lLoad.ALL(i, 5)
            ' The patch length is x2 - x1 and its width is ey, both in mm.
            Dim lx As Single = x2 - x1
            Dim ly As Single = ey
            Dim Cxy As Single = (Cx * lx + Cy * ly) / (lx + ly)
            Dim gamF As Single
            If lLoad.ALLt(i) = "L" Then gamF = Europsf.gamq Else gamF = Europsf.gamg
            ' Dividing by 1e6 turns mm² into m². Example: lx = 500 and ly = 200 give 0.1 m² times
            ' 7.75, which is 0.775, and ex * lx / 1000 * gamF is added to that.
            Dim W_lu As Single = (NS.udlT - (lLoad.ilo * gamQ)) * lx * ly / 1000000
            Dim W_e As Single = ex * lx / 1000 * gamF
            W_total = W_lu + W_e
            Dim EC_slab_sj As EC_slab_section_check = New EC_slab_section_check
            Dim Ved_p As Double = W_total * 1000 'in N 

            Dim hs_p1 As Double = Deck.h / 1000
            Dim hs_p As Double = Slab.h / 1000
            Dim Ht_p As Double = (Slab.h - Deck.yp) / 1000
            Dim c1_p As Double = lLoad.ALL(i, 2) / 1000
            Dim c2_p As Double = (lLoad.ALL(i, 5) - lLoad.ALL(i, 4)) / 1000
            Dim rhol_in_BM_prb_y As Double = Mesh.A / 1000000.0
            Dim rhol_in_BM_prb_x As Double = Mesh.A / 1000000.0
            Dim fck_p As Double = Slab.fck * 1000000.0
            Dim Gamma_C_p As Double = Europsf.gamc
            Dim VRdc_p As Double = Double.NaN 'in N
            Dim nudc_p As Double = Double.NaN
            Dim rslt2 As Types_base.rslt_int
            Call EC_slab_sj.EC_NS_slab_Punching_shear(Ved_p, hs_p1, hs_p, Ht_p, c1_p, c2_p, rhol_in_BM_prb_y, rhol_in_BM_prb_x, fck_p, Gamma_C_p, VRdc_p, nudc_p, strix, rslt2)

            lLoad.ALL(i, 6) = VRdc_p / 1000.0
            lLoad.ALL(i, 7) = Ved_p / 1000.0
            lLoad.ALL(i, 8) = nudc_p
            lLoad.ALL(i, 9) = rslt2.EC_NS_slab_Punch_shear.nu_Rdmax / 1000000.0
            lLoad.ALL(i, 10) = rslt2.EC_NS_slab_Punch_shear.ShearA_conc * 1000000.0
            lLoad.ALL(i, 11) = (rslt2.EC_NS_slab_Punch_shear.nu_Rdc / 1000000.0)
            lLoad.ALL(i, 12) = (rslt2.EC_NS_slab_Punch_shear.ShearA_control * 1000000.0)
        Next i
        For i = 1 To NUMALL
            lLoad.ALLflg(i) = False
        Next i
        ' ALL rows merge only when columns 2, 4 and 5 all match.
        For i = 1 To NUMALL
            If lLoad.ALLflg(i) = False Then
                lLoad.ALLc(i) = CStr(i)
                For b = i + 1 To NUMALL
                    If lLoad.ALL(i, 2) = lLoad.ALL(b, 2) Then
                        If lLoad.ALL(i, 4) = lLoad.ALL(b, 4) Then
                            If lLoad.ALL(i, 5) = lLoad.ALL(b, 5) Then
                                lLoad.ALL(i, 7) = lLoad.ALL(i, 7) + lLoad.ALL(b, 7)
                                a = lLoad.ALL(i, 6)
                                lLoad.ALLc(i) = lLoad.ALLc(i) & " and " & CStr(b)
                                lLoad.ALLflg(b) = True
                                lLoad.ALL(i, 8) = lLoad.ALL(i, 7) / a
                            End If
                        End If
                    End If
                Next b
            End If
        Next i
        ' This loop continues from the ALR maximum, so an ALL load replaces it only with a
        ' strictly larger ratio. LoadType 1 marks an ALL load.
        For i = 1 To NUMALL
            If lLoad.ALL(i, 8) > ufs.pp Then
                ufs.pp = lLoad.ALL(i, 8)
                FailLoad = lLoad.ALLc(i)
                LoadType = 1
                PunchVmax = lLoad.ALL(i, 7)
                W_total = lLoad.ALL(i, 7)
                PunchVdes = lLoad.ALL(i, 6)
                UF = ufs.pp
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.ALL(i, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.ALL(i, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.ALL(i, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.ALL(i, 12)
            End If
        Next i

        Punch.ds = ds
        Punch.W_total = W_total
        Punch.VS = VS
        Punch.failLoad = FailLoad
        Punch.loadType = LoadType
        Punch.punchVMax = PunchVmax
        Punch.punchVdes = PunchVdes
        ' Punch.shearA was zeroed at the start and now takes back the caller's shearA argument,
        ' which this routine never changes.
        Punch.shearA = shearA
        Punch.nu_Rdmax = rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax
        Punch.nu_Rdc = rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc
        Punch.ShearA_conc = rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc
        Punch.ShearA_control = rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control
        If ufs.ns < ufs.pp Then ufs.ns = ufs.pp
    End Sub
#End Region

#Region "EC3 bm and WC"
    ''' <summary>
    ''' Combined web crushing and hogging moment at the support, checked at the construction stage
    ''' only. Unpropped single spans are skipped, but propped single spans are still checked.
    ''' </summary>
    Sub chkWCandBM(ByRef Fail As Boolean, ByRef strix As String)
        If conStage <> 1 Then Exit Sub 'only the construction stage is checked here
        If (SpanType = spanType_index.stSINGLE And Deck.Prop = 0) Then Exit Sub

        Dim f As EC_slab_section_check = New EC_slab_section_check
        Dim fi As Double = Double.NaN
        Dim uf1 As Double = Double.NaN
        Dim uf2 As Double = Double.NaN
        Dim ManW_end1 As Double = CS.ManW * 1000
        Dim VAW_end1 As Double = CS.VaW * 1000
        Dim ManW_end2 As Double = CS.ManWMaxReac * 1000
        Dim VAW_end2 As Double = CS.VaWMaxReac * 1000
        Dim MrN As Double = Deck.MrN * 1000
        ' Deck.Pw is the resistance that chkWebCrush last wrote back.
        Dim Rpw As Double = Deck.Pw * 1000
        Dim dumy1 As Double
        Dim dumy2 As Double

        'get the web crushing uf
        Dim webCrUF As Single = 1.25
        If MetaPropertyExtender.HasMetaProperty(PrisaviaProject, "web_crushing_combined_uf") Then
            webCrUF = MetaPropertyExtender.GetMetaProperty(PrisaviaProject, "web_crushing_combined_uf")
        End If

        ' fi comes back as the combined result and is stored as ufs.ee. uf1 and uf2 are kept for
        ' the two ends.
        Call f.EC_CS_slab_Web_Crushing_and_Moment_Interaction(ManW_end1, VAW_end1, ManW_end2, VAW_end2, MrN, Rpw, fi, uf1, uf2, dumy1, dumy2, strix, 0, 0, False, , , , webCrUF)

        ufs.ee1 = uf1
        ufs.ee2 = uf2
        ufs.ee = fi

        If ufs.cs < ufs.ee Then ufs.cs = ufs.ee
    End Sub
#End Region    

#Region "EC3 bm VERIFIED"
    ''' <summary>
    ''' Shear and moment interaction for the deck at the construction stage. The routine checks the
    ''' support pair of values (VaMW, ManW) and the pair at the largest intermediate shear, and
    ''' stores the larger utilisation in ufs.dd.
    ''' </summary>
    Sub chkBMV(ByRef Fail As Boolean, ByRef strix As String)
        If conStage <> 1 Then Exit Sub 'only the construction stage is checked here
        If (SpanType = spanType_index.stSINGLE And Deck.Prop = 0) Then Exit Sub

        Dim ua As Single
        Dim f As EC_slab_section_check = New EC_slab_section_check

        Dim hp As Double = (Deck.h - Deck.t) / 1000
        Dim be As Double = (Deck.st - Deck.wcr + Deck.wtr) / 2 / 1000
        ' ab is the sloping web length. Example: be = 0.16, wtr = 0.12 and h - t = 0.059 give
        ' sqrt(0.0016 + 0.003481), which is about 0.0713 m.
        Dim ab As Double = Math.Sqrt(((be - (Deck.wtr / 1000)) ^ 2 + (Deck.h / 1000 - Deck.t / 1000) ^ 2))
        Dim tp As Double = Deck.t / 1000
        Dim wc As Double = Deck.st - Deck.wcr
        Dim theta As Double
        ' The angle uses the same rule as in chkWebCrush, so the two checks see the same web
        ' geometry.
        If wc < Deck.wtr Then
            Dim wnclforarctan As Double = (Deck.wtr - wc) / 2000
            theta = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (wnclforarctan))
        Else
            theta = Math.Atan((Deck.h / 1000 - Deck.t / 1000) / (be - (Deck.wtr / 1000)))
        End If

        theta = theta * 180 / Math.PI
        Dim gamM0 As Double = Europsf.gamm0
        Dim fyp As Double = Deck.py * 1000000
        Dim Em As Double = Deck.Em * 1000000000.0
        Dim ws As en_EC_metal_sheet_stiffening_at_support = en_EC_metal_sheet_stiffening_at_support.web_without_stiffening
        ws = en_EC_metal_sheet_stiffening_at_support.web_without_stiffening

        Dim ws1 As Double = Deck.st / 1000

        Dim SS_Counter As Integer = ((Deck.Prop + 1) * SpanType)
        'even with no stud  - proped is the same case as no proped
        Dim VEds As Double = CS.VaMW * 1000
        Dim VEdc As Double = CS.VAMWMaxIntermShear * 1000

        Dim MEds As Double = CS.ManW * 1000
        Dim MEdc As Double = CS.ManWMaxIntermShear * 1000

        Dim uf1 As Double = Double.NaN
        Dim uf2 As Double = Double.NaN
        Dim uf3 As Double = Double.NaN
        Dim Str As String = String.Empty
        Dim Mr As Double = Deck.MrN * 1000
        Dim MrF As Double = Deck.MfRd * 1000
        Dim MplRd As Double = Deck.MplRd * 1000
        Dim dumm_uf3 As Double = Double.NaN

        ' Each call reports its utilisation in its seventeenth argument. The value in dumm_uf3 is
        ' discarded.
        Call f.EC_CS_slab_Shear_Moment_Interaction(hp, ab, tp, theta, gamM0, fyp, Em, ws, ws1, VEds, MEds, Mr, MrF, MplRd, dumm_uf3, uf2, Str, strix)

        Call f.EC_CS_slab_Shear_Moment_Interaction(hp, ab, tp, theta, gamM0, fyp, Em, ws, ws1, VEdc, MEdc, Mr, MrF, MplRd, dumm_uf3, uf3, Str, strix)

        ufs.dd = Math.Max(uf2, uf3)
        ufs.dd1 = uf2
        ufs.dd2 = uf3

        If ufs.cs < ufs.dd Then ufs.cs = ufs.dd
    End Sub
#End Region    

#Region "Deflection"
    ''' <summary>
    ''' Construction-stage deflection against a limit that depends on whether ponding is allowed.
    ''' For more than one span it also runs a serviceability interaction at the internal support,
    ''' and otherwise it zeroes those factors.
    ''' </summary>
    Public Sub chkCSDeflection(ByVal nospans As Integer, ByRef Fail As Boolean, ByRef strix As String)
        Dim lp As Boolean = True
        Dim maxDef As Single
        Dim ponding As Boolean = AnOptions.isPondingApplied
        If ponding = False Then
            ' Without ponding the limit is the smallest of h/10, Leff / cdLnP and cdLAnP, all in
            ' mm. Example: h = 130, Leff = 3 m, cdLnP = 180 and cdLAnP = 20 give min(13, 16.67,
            ' 20) = 13.
            maxDef = Math.Min(Slab.h / 10, Math.Min((Deck.Leff * 1000) / lLoad.cdLnP, lLoad.cdLAnP))
            lLoad.cdLnPcrit = maxDef
        ElseIf ponding = lp Then 'ponding is allowed
            ' With ponding the h/10 cap is dropped and cdL and cdLA are used. The no-ponding limit
            ' is still recorded in cdLnPcrit for reporting.
            maxDef = Math.Min((Deck.Leff * 1000) / lLoad.cdL, lLoad.cdLA)
            lLoad.cdLPcrit = maxDef
            lLoad.cdLnPcrit = Math.Min(Slab.h / 10, Math.Min((Deck.Leff * 1000) / lLoad.cdLnP, lLoad.cdLAnP))
        End If

        ' A zero limit gives an infinite ratio.
        ufs.ii = (CS.def / maxDef)
        If ufs.ii > ufs.def Then ufs.def = ufs.ii

        If nospans > 1 Then
            Dim f As EC_slab_section_check = New EC_slab_section_check

            ' These values stay in kN and kNm, unlike the factor of 1000 applied to the same
            ' quantities in chkWCandBM.
            Dim MrN As Double = Deck.MrN
            Dim Rpw As Double = Deck.Pw
            Dim ManSLS As Double = CS.ManSLS         ' in kNm
            Dim VaSLSMaxHog As Double = CS.VaSLSMaxHog          ' in kN
            Dim ManSLSMaxReact As Double = CS.ManSLSMaxReact ' in kNm
            Dim VaSLS As Double = CS.VaSLS          'in kN

            Dim ufi As Double = Double.NaN
            Dim ufp As Double = Double.NaN
            Dim ufn As Double = Double.NaN

            'get the web crushing uf
            Dim webCrUF As Single = 1.25
            If MetaPropertyExtender.HasMetaProperty(PrisaviaProject, "web_crushing_combined_uf") Then
                webCrUF = MetaPropertyExtender.GetMetaProperty(PrisaviaProject, "web_crushing_combined_uf")
            End If

            Call f.EC_SLS_slab_interaction_at_internal_support(ManSLS, VaSLSMaxHog, ManSLSMaxReact, VaSLS, MrN, Rpw, ufi, ufp, ufn, strix, webCrUF)

            ufs.i2 = ufi
            ufs.i21 = ufp
            ufs.i22 = ufn
        Else
            ufs.i2 = 0
            ufs.i21 = 0
            ufs.i22 = 0
        End If
    End Sub
#End Region        

#Region "Vib"
    ''' <summary>
    ''' Second-stage deflection: the first ratio checks NS.def against the smaller of Leff / idL and
    ''' idLA, and the second checks the sum of NS.defpr, NS.defA and NS.def against Leff / tdL and
    ''' tdLA. Example: Leff = 4, idL = 350 and idLA = 20 give a limit of 11.43 mm, so def = 5 gives
    ''' 0.437.
    ''' </summary>
    Public Sub chkNSDeflection(ByRef Fail As Boolean, ByRef strix As String)
        Dim maxDef As Single = Math.Min((Slab.Leff * 1000) / lLoad.idL, lLoad.idLA)
        ufs.jj = NS.def / maxDef
        If ufs.jj > ufs.def Then ufs.def = ufs.jj
        maxDef = Math.Min((Slab.Leff * 1000) / lLoad.tdL, lLoad.tdLA)
        ufs.kk = (NS.defpr + NS.defA + NS.def) / maxDef
        If ufs.kk > ufs.def Then ufs.def = ufs.kk
    End Sub
    ''' <summary>
    ''' The frequency is 18 / sqrt(NS.defD), and the utilisation is NFL divided by that frequency.
    ''' Example: defD = 4 gives 9, and NFL = 5 gives 0.556. A zero defD gives an infinite frequency
    ''' and a zero ratio, and a negative defD gives NaN.
    ''' </summary>
    Public Sub chkDynamics(ByRef Fail As Boolean, ByRef frequency As Single, ByRef strix As String)
        Slab.Frequency = 18 / Math.Sqrt(NS.defD)
        ufs.ll = lLoad.NFL / Slab.Frequency
        If ufs.ll > ufs.def Then ufs.def = ufs.ll
    End Sub
#End Region

#Region "Fire"
    ''' <summary>
    ''' Fire check: the routine derives the fire spans and effective length, takes the largest fire
    ''' moment from the PI method for load combination 3, and computes the fire moment resistance
    ''' for shallow or deep decks. It stores Ma / Mr in ufs.mm and ufs.Fire and derives the end-span
    ''' uplift. The loop runs at most twice, and the second pass repeats the calculation with one
    ''' adjusted factor.
    ''' </summary>
    Public Sub chkEuroFire(ByRef Fail As Boolean, ByRef FIL1 As Single, ByRef FIL2 As Single, ByRef SLW As Single, ByRef clearSpan As Single, ByRef slab_res3 As Aslab_member_check_base.pim_results_type)
        Dim Msag As Single, Mhog As Single, ufm As Single
        Dim UUU1 As String, propped As String
        Dim DeckA As Single, DT As Single, prd As Single, SLT As Single, SLh As Single, Asl As Single, dbar As Single
        Dim dfl As ECFire.en_deck_detail
        Dim Leff As Single, bp As Single
        Dim bi As Integer = 1 'flag
        Dim iter As Integer

        Fail = False
        Out_fibre = False 'just initializing the flag
        If SpanType = spanType_index.stMULTIPLE Then SPAN2 = SPAN1
        clearSpan = SPAN - (SupWidth) / 1000

        ' Subtracting 150 below a 150 mm support and SupWidth otherwise amounts to subtracting the
        ' larger of the two. Example: SPAN1 = 3.0 and SupWidth = 100 give 2850.
        If SupWidth < 150 Then
            Fire.Span1 = SPAN1 * 1000 - 150
            Fire.Span2 = SPAN2 * 1000 - 150
        Else
            Fire.Span1 = SPAN1 * 1000 - SupWidth
            Fire.Span2 = SPAN2 * 1000 - SupWidth
        End If
        clearSpan = SPAN - (SupWidth) / 1000

        ' Only a 225 mm deck uses the clear span plus a bearing allowance. Other depths take off
        ' the smaller of the support width and 0.15 m, and the result is then capped at SPAN.
        If Deck.h = 225 Then
            If Slab.continuity = en_SlabContinuity.scEnd Then
                bp = clearSpan + (SupWidth + Deck.bearingW) / 2 / 1000
            Else
                bp = clearSpan + Deck.bearingW / 1000
            End If
        Else
            bp = SPAN - Math.Min(SupWidth / 1000, 0.15)
        End If
        'leff = minimum of bp or span length for the checks
        Leff = Math.Min(bp, SPAN)
        bp = Leff
        Fire.Leff = Leff
        Fire.clearSpan = clearSpan

        Dim Mef As Double
        Dim dum1 As Double, dum2 As Double

        Dim str As New ArrayList
        Dim ECPI As lorvara_cls_utils = New lorvara_cls_utils


        ' The same ArrayList is passed for all three list outputs, and only slab_res3 and the
        ' moment are used afterwards.
        Call EC3_EC4Controller.runPIMethod(en_load_combination.EC_lc3, slab_res3, Mef, str, str, str, dum1, dum2)
        Fire.Ma = ECPI.get_maximum_of_arrayList(slab_res3.M_des)

        Dim fcU As Single = 0.85 * Slab.fck
        BarPy = Bar.py
        Dim Fyd As Single = Mesh.py
        ' Arms and Artm start at 0.5, are passed into EuroFireShallow, and may be lowered once by
        ' the loop below before the second pass.
        Dim Arms As Single = 0.5
        Dim Artm As Single = 0.5

        iter = 1
        Do While True
            If typeofdeck = typeofdeck_index.Shallow_Deck Then
                UUU1 = Deck.Name
                DeckA = Deck.h 'METRIC DECK DEPTH
                Dim DF1 As Single = Deck.st 'METRIC DECK FLAT
                Dim DF2 As Single = Deck.wtr
                Dim Dw As Single = Deck.wcr 'METRIC WEB DEPTH
                Dim Ys As Single = DF1 - Dw
                ' This is the same width test as in chkV: wcr + wtr greater than st selects detail
                ' A.
                If Deck.wcr + Deck.wtr > Deck.st Then
                    dfl = ECFire.en_deck_detail.detA
                Else
                    dfl = ECFire.en_deck_detail.detB
                End If

                DT = Deck.t 'METRIC THICKNESS
                prd = Fire.prd
                SLT = Slab.type
                SLh = Slab.h
                Asl = Mesh.A 'MESH AREA
                cover = Mesh.cover
                dbar = Bar.dia 'BAR DIAMETER
                barpos = Bar.yr
                ' The deck strength used in fire is capped at Deck.pyFireMax.
                deckpy = Math.Min(Deck.py, Deck.pyFireMax)
                If (Deck.Prop = 0) Then
                    propped = "n"
                Else
                    propped = "y"
                End If
                ' Periods of 30 or less set Ma = 0 and Mr = 1, which makes the fire utilisation
                ' zero.
                If Fire.prd > 30 Then
                    Call EuroFireShallow(UUU1, DeckA, DF1, DF2, Dw, Ys, dfl, DT, prd, SLT, SLh, Asl, cover, _
                                dbar, barpos, BarPy, Fyd, fcU, deckpy, propped, Msag, Mhog, Artm, Arms)
                    Fire.Msag = Msag
                    Fire.Mhog = Mhog
                    ' If none of the three conditions matches, Fire.Mr keeps its previous value.
                    If (Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Standard_Method Or Fire.FireEuroMeth = en_FireEuroMeth.Eurocode_Fibre_Method) And Slab.continuity = en_SlabContinuity.scSingle Then Fire.Mr = Msag
                    ' The expression simplifies to (S + sqrt(S² - Mhog²/4)) / 2 with S = Msag +
                    ' Mhog/2. Example: Msag = 10 and Mhog = 8 give S = 14 and (14 + sqrt(180)) /
                    ' 2, which is about 13.71.
                    If (Slab.continuity = en_SlabContinuity.scEnd) Then Fire.Mr = (16 * (Msag + Mhog / 2) + Math.Sqrt(256 * ((Msag + Mhog / 2) ^ 2) - 64 * Mhog * Mhog)) / 32
                    If (Slab.continuity = en_SlabContinuity.scInternal) Then Fire.Mr = Msag + Mhog
                Else
                    Fire.Ma = 0
                    Fire.Mr = 1
                End If
            Else
                fcU = 0.85 * Slab.fck
                BarPy = Bar.py
                SLh = Slab.h
                SLT = Slab.type
                Dim ufR As Single = Bar.dia
                ' Only depths of 225 and 210 compute Msag. Any other depth leaves Msag at its
                ' previous value, which is zero on the first pass.
                Select Case Deck.h
                    Case 225
                        Call EuroFire225(fcU, BarPy, SLh, SLT, ufR, Msag)
                    Case 210
                        Call EuroFire210(fcU, BarPy, SLh, SLT, ufR, Msag)
                End Select
                Fire.Msag = Msag
                Fire.Mhog = 0
                Fire.Mr = Msag
            End If
            ' A zero Mr skips the division, so ufm keeps its previous value, which is zero on the
            ' first pass. Debug.Assert only signals in debug builds.
            If Fire.Mr <> 0 Then
                ufm = Fire.Ma / Fire.Mr
            Else
                Debug.Assert(False)
            End If
            ufs.mm = ufm

            Fire.upLift = -99
            ' Uplift stays at -99 for spans that are not end spans and is -1 when the two spans
            ' are equal. Otherwise it is (Mhog - Fe Lu²/2) / Lu, floored at 0. Example: Fe = 8 and
            ' Lu = 3 give Mpp = 36, so Mhog = 40 gives 1.33.
            If Slab.continuity = en_SlabContinuity.scEnd Then 'End SPANS 
                If SPAN1 = SPAN2 Then
                    Fire.upLift = -1
                Else
                    Dim Fe As Single = FIL + SLW
                    Dim Lu As Single = Math.Min(SPAN1, SPAN2)
                    Dim Mpp As Single = Fe * (Lu ^ 2) / 2
                    Fire.upLift = (Mhog - Mpp) / Lu
                    Fire.upLift = Math.Max(0, Fire.upLift)
                End If
            End If
            ufs.Fire = Math.Max(ufs.mm, ufs.Fire)

            Dim cr32 As Single = Fire.Mr
            Dim bp32 As Single = Mhog
            Dim Asl32 As Single = Msag
            Dim hp32 As Single = 9 * cr32 / 16
            Dim bReal As Single
            Dim cReal As Single

            ' bi starts at 1 and becomes 2 after the first adjustment, so the second pass leaves
            ' through the Else branch. Example: Mr = 13.71 and Mhog = 8 give a ratio of 0.58,
            ' which goes to MAX with 0.7, and 0.4 is taken off the result to give Artm.
            If bi = 1 Then
                If Fire.Mr > Mhog Then
                    bReal = MAX(0.7, bp32 / cr32)
                    Artm = CSng(bReal - 0.4)
                    bi = iter + 1

                Else
                    ' The sagging adjustment compares Msag with 9/16 of Mr. If neither moment test
                    ' holds, the loop ends after a single pass.
                    If 9 * Fire.Mr / 16 > Msag Then
                        cReal = MAX(0.7, Asl32 / hp32)
                        Arms = CSng(cReal - 0.4)
                        bi = iter + 1
                    Else
                        Exit Do
                    End If
                End If
            Else
                Exit Do
            End If
            iter = iter + 1
        Loop
    End Sub
#End Region '/fire

End Module
