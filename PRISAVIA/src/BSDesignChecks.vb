' Runs design checks on a profiled steel deck slab: web crushing, bending, longitudinal shear,
' vertical shear, punching, combined moment and shear, deflection, vibration and fire. Each check
' reads shared module-level records (Deck, Slab, Bar, Mesh, CS, NS, lLoad, Fire and the span
' settings) and writes its capacities and ratios back into them. Each ratio goes into its own ufs
' field and then raises a running maximum: ufs.cs, ufs.ns, ufs.def or ufs.Fire. Call order matters
' because some checks feed others: chkWebCrush sets CS.Pw, chkWCandBM sets CS.ManW and CS.VaW,
' chkV sets CS.Vr and chkBM sets Deck.dc, and later checks read all of these. conStage 1 selects
' the branches built on CS values; any other value selects the branches built on NS, Slab and Bar
' values.
Option Strict Off
Option Explicit On

Module BSDesignChecks
	'******************************************************************************
	'*******************START OF CODELESS COPIES OF CALC FUNCTIONS*****************
	'******************************************************************************

    Public Sub chkWebCrush(ByRef Fail As Boolean, ByRef strix As String)
        ' Finds the web crushing resistance rw, stores it in CS.Pw and sets ufs.cc = CS.Va /
        ' CS.Pw. For a Deep_Deck with Deck.Prop 0, nothing is computed: rw is read back from
        ' CS.Pw, so CS.Pw must already hold a value and only the ratio is refreshed. Otherwise rw
        ' is built from five factors, and a usable Deck.WCC replaces it.
        Dim FAC1 As Single
        Dim FAC2 As Single
        Dim FAC3 As Single
        Dim FAC4 As Single
        Dim FAC5 As Single
        Dim rw As Single
        Dim Xx As Single
        Dim D1 As Single
        Dim D2 As Single
        Dim Limit As Single
        Dim Pc As Single
        Dim Pv As Single
        Dim MAX_D2 As Single
        Dim MIN_D2 As Single
        Dim sumDCOND As Single
        Dim SumDDECK As Single
        Dim dp As Single
        Dim b As Single
        Dim c As Single
        Dim Area As Single
        Dim Intertia As Single
        Dim Supwidthlimit As Single
        Dim dplim As Single
        Dim bp_Renamed As Single
        Dim bc As Single
        Dim rc As Single
        Dim rt As Single
        Dim Rwc_Renamed As Single
        Dim rwt As Single
        Dim lp As Single

        ' bp_Renamed, which sets the web angle further down, gets its value only through this
        ' call.
        calcGeomData(Area, Intertia, lp, dp, bp_Renamed)

        sumDCOND = Deck.py

        SumDDECK = Deck.t

        Pc = 2.5 * SumDDECK

        ' Deck.Em is multiplied by 1000 before it enters D2, so D2 = Sqrt(1000 * Deck.Em *
        ' Deck.py).
        Pv = Deck.Em * 1000

        ' Every other case first finds the web angle dplim in degrees as Atan(Deck.h / bp_Renamed)
        ' * 180 / 3.1415926. For example, h = 50 and bp = 50 give 45 degrees.
        If typeofdeck = typeofdeck_index.Deep_Deck And Deck.Prop = 0 Then

            '**** calculate web crushing for DEEP DECK
            rw = CS.Pw
        Else
            '**** Calculate theta
            dplim = Math.Atan(Deck.h / bp_Renamed) * 180 / 3.1415926

            '*** calculate factor 1
            If SpanType <> spanType_index.stSINGLE Or Deck.Prop <> 0 Then
                ' FAC1 is halved only for a single span on an unpropped deck. Any other SpanType,
                ' or any propped deck, uses 1.
                FAC1 = 1
            Else
                FAC1 = 0.5
            End If

            '*** calculate factor 2
            If Deck.Prop = 0 Then
                ' The bearing length is SupWidth for an unpropped deck and propWidth when
                ' Deck.Prop is non-zero.
                Supwidthlimit = SupWidth
            Else
                Supwidthlimit = propWidth
            End If

            If typeofdeck = typeofdeck_index.Deep_Deck And Deck.Prop = 0 Then
                Supwidthlimit = 75
            End If

            ' Whatever its source, the bearing length used in FAC4 is capped at 200, so a 250
            ' support counts as 200.
            Supwidthlimit = MIN(Supwidthlimit, 200)

            ' FAC2 grows with the square of the thickness, so doubling Deck.t quadruples this
            ' factor.
            FAC2 = 0.15 * FAC1 * System.Math.Pow(Deck.t, 2)

            '**** calculate factor 3
            D2 = Math.Sqrt(Pv * sumDCOND)

            ' Because Pc is 2.5 * Deck.t, Pc / Deck.t is 2.5 for any non-zero thickness. FAC3 is
            ' therefore always 1 - 0.1 * Sqrt(2.5), about 0.842.
            FAC3 = 1 - 0.1 * Math.Sqrt(Pc / Deck.t)

            '**** calculate factor 4
            FAC4 = 0.5 + Math.Sqrt(Supwidthlimit / 50 / Deck.t)

            '**** calculate factor 5
            FAC5 = 2.4 + (dplim / 90) ^ 2

            '*** Calculate wc
            Xx = 2 * FAC2 * D2 * FAC3 * FAC4 * FAC5 / 1000

            ' Xx is divided by 1000 and then multiplied by 1000, so rw = 2 * FAC2 * D2 * FAC3 *
            ' FAC4 * FAC5 / Deck.st. Example: a bearing of 100 on t = 1 gives FAC4 = 0.5 + Sqrt(2)
            ' = 1.914, and a 45 degree web gives FAC5 = 2.4 + 0.5^2 = 2.65.
            rw = Xx * 1000 / Deck.st

            Dim alpha_Renamed As Single

            alpha_Renamed = 1
            ' A Deck.WCC other than 0 or 99 replaces the computed rw entirely. The replacement
            ' uses the raw SupWidth, not the capped, prop-dependent Supwidthlimit, with alpha
            ' fixed at 1. Example: WCC 10, SupWidth 100 and t 1 give 10 * (0.5 + 1.414) = 19.14.
            If Deck.WCC <> 99 And Deck.WCC <> 0 Then
                Dim t As Single = Deck.t
                Dim bs As Single = SupWidth
                Dim wc As Single = Deck.WCC
                Dim W_C_red As Single

                W_C_red = alpha_Renamed * wc * (0.5 + (bs / (50 * t)) ^ 0.5)
                rw = W_C_red
            End If
        End If

        '***********UTILISATION FACTOR**************
        CS.Pw = rw
        ' CS.Pw is written before the ratio so that later checks read the same resistance. This is
        ' Single division, so a zero CS.Pw gives infinity (or NaN for 0/0) rather than an
        ' exception.
        ufs.cc = CS.Va / CS.Pw

        ' ufs.cs only rises here, keeping the largest of the ratios compared into it so far.
        If ufs.cs < ufs.cc Then
            ufs.cs = ufs.cc
        End If


    End Sub

    ''' <summary>
    ''' Bending check. With conStage 1 it compares CS moments with CS resistances rescaled by
    ''' Deck.py / Deck.pyR, writes ufs.aaP, ufs.aaN and ufs.aa, and appends a trace to strix.
    ''' Otherwise it balances the deck, bar and concrete forces to get a lever arm, stores the
    ''' geometry and forces on Deck and sets NS.MrP and ufs.ff. In that branch it returns Ap, ds,
    ''' dsd, Abpm, db, dc and z by reference.
    ''' </summary>
    Public Sub chkBM(ByRef Fail As Boolean, ByRef Ap As Single, ByRef dc As Single, ByRef ds As Single, ByRef dsd As Single, ByRef Abpm As Single, ByRef db As Single, ByRef z As Single, ByRef fc As Single, ByRef UF As Single, ByRef strix As String, Optional ByVal nospans As Integer = -1)
        Dim Mdp As Single
        Dim Mds As Single
        Dim UFp As Single
        Dim UFdiff As Single
        Dim BM_resistance_total_section As Single
        Dim yp As Single
        Dim lsp As Single
        Dim yb As Single
        Dim Fbar As Single
        Dim Fc1 As Single
        Dim BM_resistance_concrete As Single
        Dim U_Fd As Single
        Dim Preliminary_dc As Single

        Dim Y As Single
        Dim Py_BM As Single

        ' Both resistances are rescaled by the current deck strength over Deck.pyR. For example,
        ' CS.MrP 5 with py 350 and pyR 280 gives Mdp = 6.25.
        If conStage = 1 Then

            'CS Positive moment
            Mdp = CS.MrP * Deck.py / Deck.pyR

            Mds = CS.MrN * Deck.py / Deck.pyR

            UFp = CS.Map / Mdp

            strix = strix & "***  CS, Check bending in critical flange due to positive moment" & vbLf
            strix = strix & "MrP        = " & Mdp & vbLf
            strix = strix & "UFp        = " & UFp & vbLf

            ' Double or continuous spans differing by more than 0.01 use the unreduced CS.Man.
            ' Every other case uses CS.ManW, which chkWCandBM writes after its redistribution
            ' step, so that check has to run first for the value to be current.
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then
                UF = CS.Man / Mds
            Else
                UF = CS.ManW / Mds
            End If

            ' ufs.aaN and ufs.aaNResidual both receive the same negative-moment ratio, and ufs.aa
            ' keeps the larger of the positive and negative ratios.
            ufs.aaP = UFp
            '*******IMPORTANT******
            '*******CHECK SENSE OF WILL BE MOMENT THAT LEADS TO MAX FAIL, IT MAY NOT BE Man
            ufs.aaN = UF
            '***********************

            ufs.aaNResidual = UF

            '*** WOULD OTHERWISE USE MAXIMUM
            ufs.aa = Math.Max(UFp, UF)

            If ufs.cs < ufs.aa Then
                ufs.cs = ufs.aa
            End If
        Else
            '    ' To get the UF, you need to get the moment resistance of the composite slab

            ' get deck area
            calcGeomData(Ap, Y, lsp, ds, Py_BM)

            ' dsd keeps the centroid depth from calcGeomData because ds is overwritten by a
            ' force-weighted depth, and the second weighting further down needs the original
            ' value.
            dsd = ds

            ' A Deep_Deck replaces the geometry with fixed values, Ap = 1333 and ds = Slab.h -
            ' 105. chkShearBond and chkV use the same pair.
            If typeofdeck = typeofdeck_index.Deep_Deck Then

                Ap = 1333
                ds = Slab.h - 105
                dsd = ds
            End If

            'get bar area and depth to cg of re-bar from base of concrete (assume 300 yep20...this is hard coded in PRISAVIA libraries)

            Abpm = Bar.Apm
            db = Slab.h - Bar.yr

            'asign bar yield to bar
            yb = Abpm * Bar.py / 1.05
            ' yp is the deck yield force, yb the bar yield force, and Fc1 the concrete capacity
            ' over the depth Slab.h - Deck.h. The MIN steps that follow make the forces balance so
            ' that Fc1 = yp + Fbar.
            yp = 0.93 * Ap * Deck.py
            Fc1 = 0.45 * Slab.fcu * 1000 * (Slab.h - Deck.h)

            ' Example with yp = 500, yb = 400 and Fc1 = 700: Fbar = MIN(350, 400) = 350, then Fc1
            ' = MIN(850, 700) = 700, then Fbar = MIN(200, 350) = 200. The bar carries only what
            ' the concrete leaves after the deck, and never more than 0.7 * yp.
            Fbar = MIN(0.7 * yp, yb)
            Fc1 = MIN(Fbar + yp, Fc1)
            Fbar = MIN(Fc1 - yp, Fbar)
            ' If the concrete cannot even balance the deck, the bar is dropped and the deck force
            ' is cut to the concrete capacity. For example, Fc1 = 400 in the example above gives
            ' Fbar = -100, so Fbar becomes 0 and yp becomes 400.
            If Fbar <= 0 Then
                Fbar = 0
                yp = MIN(Fc1, yp)
            End If
            Fc1 = MIN(Fbar + yp, Fc1)
            ' ds becomes the force-weighted depth of the tension resultant. For example, yp 500 at
            ' 90 and Fbar 200 at 110 give 67000 / 700 = 95.7. If yp and Fbar are both zero this is
            ' 0/0, which gives NaN.
            ds = (yp * ds + Fbar * db) / (yp + Fbar)

            'Get Concrete compression force
            Preliminary_dc = Fc1 / (0.45 * Slab.fcu * 1000)
            ' Preliminary_dc is the depth of concrete, stressed at 0.45 * fcu * 1000, needed to
            ' carry Fc1. It is capped at 0.45 * ds and Fc1 is cut in the same proportion. For
            ' example, Preliminary_dc 40 with ds 80 gives dc 36 and scales Fc1 by 0.9.
            dc = MIN(Preliminary_dc, 0.45 * ds)
            Fc1 = Fc1 * MIN(dc / Preliminary_dc, 1)
            ' Cutting Fc1 can leave less room for the bar, so the balance and the zero-bar
            ' fallback are repeated with the new Fc1.
            Fbar = MIN(Fc1 - yp, Fbar)
            If Fbar <= 0 Then
                Fbar = 0
                yp = MIN(Fc1, yp)
            End If
            ' The tension depth is recomputed from dsd rather than ds, because ds already holds
            ' the first weighted depth and weighting it again would shift it twice.
            ds = (yp * dsd + Fbar * db) / (yp + Fbar)
            ' z runs from the tension resultant to the middle of the concrete block but never
            ' exceeds 0.95 * ds. For example, ds 100 and dc 4 give MIN(98, 95) = 95.
            z = MIN(ds - dc / 2, 0.95 * ds)

            'get moment resistacne of section
            BM_resistance_total_section = Fc1 * z / 1000

            ' The moment is Fc1 * z / 1000, and NS.MrP divides it by 1000 again. Deck.dc stored
            ' here is the gauge length that chkShearBond reads.
            Deck.dd = dsd
            Deck.ds_M = ds
            Deck.db = db
            Deck.dc = dc
            Deck.z = z

            Deck.Fcon = Fc1 / 1000
            Deck.Fbar = Fbar / 1000
            Deck.Fdeck = yp / 1000
            '*************************
            NS.MrP = BM_resistance_total_section / 1000

            '    'work out util factor for concrete + decking
            U_Fd = NS.Map / NS.MrP
            ' ufs.ff = NS.Map / NS.MrP, and it raises ufs.ns if larger.
            ufs.ff = U_Fd

            If ufs.ns < ufs.ff Then
                ufs.ns = ufs.ff
            End If

        End If

    End Sub

    ''' <summary>
    ''' Longitudinal shear check, run only when Deck.LongShearMeth is mk; any other method sets
    ''' ufs.gg to 0 and leaves ufs.ns alone. The resistance adds a strut term from Deck.Mr and
    ''' Deck.Kr, a term from the bars acting as links and, when studs are used, a stud term. The
    ''' applied shear NS.Vas is NS.Va less a dead-load share for unpropped decks. It reads Deck.dc,
    ''' which chkBM's non-conStage-1 branch writes.
    ''' </summary>
    Public Sub chkShearBond(ByRef Fail As Boolean, ByRef UF As Single, ByRef strix As String)
        Dim Y As Single
        Dim lp As Single
        Dim yb As Single
        Dim MrP As Single
        Dim tauRD As Single
        Dim eta_equlibrium As Single
        Dim VLPR_H As Single
        Dim VLPr_links As Single
        Dim AS_SPAN As Single
        Dim VLPR As Single
        Dim VL As Single
        Dim Py_M As Single
        Dim yp As Single
        Dim dp As Single
        Dim dc As Single
        Dim Abpm As Single
        Dim db As Single
        Dim Leval As Single
        Dim Mr As Single
        Dim Lb As Single
        Dim Vr As Single
        Dim kv As Single
        Dim StudStrength As Single
        Dim CB_stud As Single
        Dim res As Single
        Dim Pa As Single
        Dim Z As Single
        Dim AL_pitch As Single
        Dim Alr_4_nstud As Single
        Dim Alr_3_nstud As Single

        Dim UF_MR As Single
        Dim UF_FV1 As Single
        Dim UF_FV2 As Single
        Dim bp_Renamed As Single

        If Deck.LongShearMeth = en_longShearMeth.mk Then

            ' The argument order differs from chkBM: the first output lands in yp and the fourth
            ' in dc, the slots chkBM uses for Ap and ds. A Deep_Deck then overwrites them with the
            ' same 1333 and Slab.h - 105.
            calcGeomData(yp, dp, lp, dc, bp_Renamed)
            Abpm = Bar.Apm
            db = Slab.h - Bar.yr

            MrP = 0
            tauRD = 0
            eta_equlibrium = 0
            AS_SPAN = 0
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                yp = 1333
                dc = Slab.h - 105
            End If
            Leval = Slab.Leff
            ' With no ALL or ALR loads, the shear span NS.Lv defaults to a quarter of Slab.Leff;
            ' otherwise its existing value is kept. Mr is NS.Lv * 1000 and divides every
            ' resistance term, so a zero NS.Lv makes them infinite or NaN.
            If NUMALL = 0 And NUMALR = 0 Then
                NS.Lv = Leval / 4
            End If
            'get moment at point of max shear when one part reaches yield
            Mr = NS.Lv * 1000

            'get dist between gauge poinst Lb - pick up lower bound
            Lb = Deck.dc

            '*****************************************************************************************
            '*Get vertical shear per unit length that can be transferred by inclined strut mechansim *
            '* as laid out in EC4 1.1:12.4.3                                                          *
            '*****************************************************************************************
            VL = 1000 * dc / 1.25 * (Deck.Mr * yp / (1000 * Mr) + Deck.Kr * Math.Sqrt(Slab.fcu))

            'get shear pr wed and convert to per metre
            VLPR = 2 * VL

            '*****************************************************************************************
            '*Get vertical shear per unit length that can be transferred by shear links as laid out  *
            '* in EC4 1.1:12.4.3                                                                      *
            '*****************************************************************************************

            'work out dist between bars and height of resultant (Lr)
            yb = Slab.h - Bar.yr
            ' Z is a fifth of the slab depth, so the link lever arm yb - Z / 2 equals Slab.h -
            ' Bar.yr - 0.1 * Slab.h. Bar area per 1000 of width follows: a 10 bar at Deck.st 300
            ' gives 78.54 * 1000 / 300 = 261.8.
            Z = 0.2 * Slab.h

            'work out to per meter width
            AL_pitch = Math.PI * (Bar.dia / 2) ^ 2 * 1000 / Deck.st

            ' If the deck has neither Mr nor Kr strut values, only the link term counts. Otherwise
            ' the strut term VL is added to the links, but the sum cannot exceed VLPR = 2 * VL.
            If Deck.Kr = 0 And Deck.Mr = 0 Then
                VLPr_links = (yb - Z / 2) / 1.25 * (Bar.py * AL_pitch / Mr)
            Else
                VLPr_links = Math.Min(VLPR, VL + (yb - Z / 2) / 1.25 * (Bar.py * AL_pitch / Mr))
            End If

            '*****************************************************************************************
            'get the basic tauu shear per unit length when yd = 450Nmm etc
            '*****************************************************************************************
            MrP = Abpm * Bar.py / 1.05 * (Slab.h - Bar.yr - Lb / 2)
            ' MrP is the bar force times its lever arm to the middle of Lb, and it is later
            ' reported through NS.M_bar. eta_equlibrium is MrP over Mr.
            eta_equlibrium = MrP / Mr

            ''''''''''''''''''BS5950 methods
            CB_stud = 1.1 * Stud.dia
            res = 30
            kv = Math.Min(4, IIf(CB_stud > 0, 1 + res / CB_stud, Single.PositiveInfinity))

            If Stud.Use And Stud.No <> 0 Then
                'Get actual vertical shear resistance (BS5950:8.9.4.4.3a)
                Call BS5950Controller.Table5(Pa)
                ' Pa is passed to BS5950Controller.Table5, reduced by 10 percent for Slab.type 1,
                ' and 40 percent of it, times 1000, becomes the stud strength.
                If Slab.type = 1 Then
                    Pa = 0.9 * Pa
                End If

                ' Studs per 1000 of width are Stud.No * 1000 / Deck.st, so one stud every 300
                ' gives 3.33. The stud term is that count times StudStrength times the lever arm
                ' dc - Lb / 2, divided by Mr.
                StudStrength = 0.4 * Pa * 1000

                'Get the number of studs ina a metre width of deck
                Alr_4_nstud = Stud.No * 1000 / Deck.st
                'calc vertical strengtch
                AS_SPAN = Alr_4_nstud * StudStrength * (dc - Lb / 2) / Mr
                Stud.pa = StudStrength
            End If

            ''''''''''''''''''combine shear resistance from BS5950 method and MKOwnsend method
            '********************************************************
            '* BS5950 && contribution and then longsh for EC4 method *
            '********************************************************
            '*get basic load on lone
            If Deck.Prop <> 0 Then
                ' A propped deck takes the full NS.Va. An unpropped one subtracts 1.4 times half
                ' the span's deck, concrete and reinforcement loads: loads summing to 3 over Leval
                ' 4 remove 1.4 * 3 * 2 = 8.4.
                NS.Vas = NS.Va
            Else
                NS.Vas = NS.Va - 1.4 * ((lLoad.dld + lLoad.dlc + lLoad.reinft) * 0.5 * Leval * 1)
            End If

            tauRD = 0

            '*FROM EQN (15) OF MK OWNSEND PAPER
            Vr = (VLPr_links + 0.5 * AS_SPAN) / 1000

            'get Util factor and store results
            NS.VS = 1.5 * VLPr_links / 1000
            ' Vr counts the links in full and the studs at half, and NS.VS is the smaller of Vr
            ' and 1.5 times the link term. For example, links 20000 and studs 10000 give Vr = 25
            ' against 1.5 * 20 = 30, so NS.VS = 25.
            NS.VS = Math.Min(NS.VS, Vr)
            NS.V_deck = VLPr_links


            ' UF = NS.Vas / NS.VS. A zero NS.VS gives infinity under Single arithmetic rather than
            ' an exception.
            UF = NS.Vas / NS.VS

            'EC_Output
            ufs.gg = UF
            NS.V_bar = tauRD
            NS.M_bar = MrP
            NS.V_stud = AS_SPAN
            'EndEC_Output

            If ufs.ns < ufs.gg Then
                ufs.ns = ufs.gg
            End If

        Else
            'EC_Output
            ufs.gg = 0
            'EndEC_Output

        End If

    End Sub

    ''' <summary>
    ''' Vertical shear check. With conStage 1 it finds the web shear resistance CS.Vr from the web
    ''' slenderness and sets ufs.bb; chkBMV later divides by that CS.Vr. Otherwise it finds the
    ''' concrete rib resistance VRc, adds the deck share VRp (Deck.Pw for a Deep_Deck, 0 otherwise),
    ''' and sets NS.Vr, ufs.hh and the ByRef results.
    ''' </summary>
    Public Sub chkV(ByRef Fail As Boolean, ByRef bR As Single, ByRef ds As Single, ByRef v As Single, ByRef vc As Single, ByRef VRc As Single, ByRef VRp As Single, ByRef UF As Single, ByRef strix As String)
        Dim dc As Single
        Dim rho As Single
        Dim dp As Single
        Dim Xx As Single
        Dim fen As Single
        Dim R1 As Single
        Dim R2 As Single
        Dim R3 As Single
        Dim R4 As Single
        Dim VT1 As Single
        Dim VT2 As Single
        Dim Rs As Single
        Dim kv As Single
        Dim VRp_kN As Single
        Dim yd As Single
        Dim VL As Single
        Dim Ap As Single
        Dim bp_Renamed As Single
        Dim yp As Single
        Dim Lambda As Single
        Dim HVPl As Single
        Dim Py_v As Single
        Dim undtau As Single
        Dim ita As Single
        Dim Leq As Single
        Dim kvu As Single
        Dim rhou As Single
        Dim Xx_tau As Single
        Dim Alr_4_nstud As Single
        Dim Vr As Single
        Dim ss As Single
        Dim tauRp As Single
        Dim VRm As Single
        Dim spans As Single
        Dim lu As Single
        Dim eta_equlibrium As Single
        Dim angle As Single
        Dim zg As Single
        Dim KSI As Single
        Dim Nr As Single
        Dim xu As Single
        Dim l2 As Single
        Dim ZRdp As Single
        Dim Blook As Single
        Dim ZRdr As Single
        Dim yl As Single
        Dim y1 As Single
        Dim Py_BM As Single
        Dim yb As Single
        Dim Abpm As Single
        Dim db As Single
        Dim Mbpm As Single
        Dim Mps_Mss As Single
        Dim d2 As Single
        Dim YPRE As Single
        Dim Area As Single
        Dim mu_Renamed As Single
        Dim W As Single
        Dim NUM As Single
        Dim fsum As Single
        Dim pl As Single
        Dim dlim As Single
        Dim FAC1 As Single
        Dim Y As Single
        Dim lp As Single
        Dim tauRD As Single
        Dim rho_int As Single

        Dim VR_SHEAR As Single
        Dim N1 As Single
        Dim N2 As Single


        '******determine btot (around the contour of the parallel sided ribs and webs)***
        spans = (Deck.Prop + 1) * SpanType

        calcGeomData(Ap, Y, lp, ds, bp_Renamed)

        ' spans, set above, is Prop + 1 times the numeric SpanType value. It only decides whether
        ' CS.Va is halved in the conStage 1 ratio.
        fen = Deck.Em * 1000

        ' kv is the web height over its sloping length, the sine of the web angle. For example, h
        ' 60 and bp 80 give 60 / 100 = 0.6.
        kv = Deck.h / Math.Sqrt(bp_Renamed ^ 2 + Deck.h ^ 2)

        If conStage = 1 Then

            'CS Shear
            lu = lp / Deck.t * Math.Sqrt(Deck.py / fen)

            ' The shear strength follows three slenderness bands that meet without a jump. At lu =
            ' 4, both 5.6 / 16 and 1.4 / 4 give 0.35 * py; at lu = 2.33, 1.4 / 2.33 gives 0.6 *
            ' py. lu = 5 gives 0.224 * py.
            If lu > 4 Then
                CS.pv_Renamed = 5.6 * Deck.py / lu ^ 2
            ElseIf lu <= 4 And lu > 2.33 Then
                CS.pv_Renamed = 1.4 * Deck.py / lu
            ElseIf lu <= 2.33 Then
                CS.pv_Renamed = 0.6 * Deck.py
            End If
            CS.pb = CS.pv_Renamed

            ' The two factors of 1000 cancel, so CS.Vr = 2 * pv * t * lp * kv / Deck.st.
            CS.Vr = CS.pv_Renamed * Deck.t * lp * kv * 2 * 1000 / Deck.st / 1000

            ' Unequal double or continuous spans check CS.VaM. Otherwise half of CS.Va is checked
            ' when spans exceeds 1, and all of CS.Va when it does not.
            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then
                ufs.bb = CS.VaM / CS.Vr

            ElseIf spans > 1 Then
                ufs.bb = (CS.Va / 2) / CS.Vr

            Else
                ufs.bb = CS.Va / CS.Vr

            End If

            If ufs.cs < ufs.bb Then
                ufs.cs = ufs.bb
            End If

        Else
            'get BR
            If Deck.wcr + Deck.wtr > Deck.st Then
                ' bR is the rib width used for shear. When wcr + wtr exceeds the pitch, it is the
                ' smaller of st - wcr and wtr; otherwise it is their mean. For example, st 300,
                ' wcr 150 and wtr 100 give (150 + 100) / 2 = 125.
                bR = MIN(Deck.st - Deck.wcr, Deck.wtr)
            Else
                bR = (Deck.st - Deck.wcr + Deck.wtr) / 2
            End If

            yp = Slab.h
            dc = Deck.h
            Abpm = Bar.Apm
            db = Slab.h - Bar.yr
            dp = ds
            If typeofdeck = typeofdeck_index.Deep_Deck Then
                'deckarea and thickness
                Ap = 1333

                ds = Slab.h - 105
                dp = ds
            End If

            ' Get the yield load of the compression and ten resdinforcement
            yb = Abpm * Bar.py / 1.05
            yp = 0.93 * Ap * Deck.py

            ' Unlike chkBM, the full bar yield force is used here without any force balance, so ds
            ' is a simple yield-weighted depth of deck and bar.
            ds = (yp * ds + yb * db) / (yp + yb)

            If typeofdeck = typeofdeck_index.Deep_Deck Then
                ' For a Deep_Deck, Deck.Pw is added to the concrete resistance, ds is taken at the
                ' bar, and the reinforcement ratio comes from the bar alone, capped at 3.
                VRp = Deck.Pw
                ds = db
                undtau = Abpm * 100 / (bR * ds * 1000 / Deck.st)
                ita = MIN(undtau, 3)
            Else
                'set deck data to default whenused for shallow deck
                VRp = 0
                'get the deck rho and get bar/mesh data
                rhou = 100 * Ap / (1000 * dp)
                ' Shallow decks add the deck ratio (on 1000 width at depth dp) and the bar ratio
                ' (on bR per Deck.st). Each is capped at 3, and so is their sum.
                rho = MIN(rhou, 3)
                'work out percent reinforcement used
                Xx_tau = (Abpm * 100 / (bR * db * 1000 / Deck.st))
                tauRp = MIN(Xx_tau, 3)
                ita = rho + tauRp
                ita = MIN(ita, 3)

            End If
            ' Lambda is 400 / ds but never below 1, so depths over 400 gain nothing. The concrete
            ' strength is capped at 40 in both the stress formula and its 0.8 * Sqrt limit.
            ss = (400 / ds)
            Lambda = MAX(ss, 1)
            Py_v = MIN(Slab.fcu, 40)

            ' Example: ita 1, ds 100 and fcu 30 give 0.79 * 1 * 4^0.25 / 1.25 * (30 / 25)^(1/3) =
            ' 0.95. This is well under both 0.8 * Sqrt(30) = 4.38 and the cap of 5.
            vc = MIN(0.79 * ita ^ (1 / 3) * Lambda ^ (1 / 4) / 1.25 * (Py_v / 25) ^ (1 / 3), 0.8 * Math.Sqrt(Py_v))
            vc = MIN(vc, 5)

            ' Slab.type 1 reduces vc by 20 percent.
            If Slab.type = 1 Then
                vc = vc * 0.8
            End If

            ' The 1000 factors cancel, so VRc = bR * ds * vc / Deck.st. For example, bR 125, ds
            ' 100, vc 0.6 and st 300 give 25.
            VRc = bR * ds * vc * 1000 / Deck.st / 1000

            NS.Vr = VRc + VRp
            ufs.hh = NS.Va / NS.Vr
            UF = ufs.hh

            ' v is the stress left for the concrete after the deck share VRp, floored at 0 when
            ' VRp alone exceeds NS.Va.
            v = Math.Max(0, (NS.Va - VRp) / (bR * ds * 1000 / Deck.st / 1000))

            'Output Intermediate
            NS.v = v
            NS.tauRD = tauRD
            NS.vc = vc
            NS.kv = kvu
            Deck.rho = rho_int
            NS.eta = eta_equlibrium

            NS.VRc = VRc
            NS.VRp = VRp

            'END

            'save results
            Deck.bR = bR
            ' Deck.ds_V keeps the shear depth apart from the bending depth Deck.ds_M that chkBM
            ' writes.
            Deck.ds_V = ds
            '**************
            If ufs.ns < ufs.hh Then
                ufs.ns = ufs.hh
            End If

        End If


    End Sub

    ''' <summary>
    ''' Punching check over two load tables, lLoad.ALR (NUMALR rows) and lLoad.all (NUMALL rows).
    ''' Each row gets a capacity in column 6, an applied stress in column 7 and their ratio in
    ''' column 8. Rows of equal size are then grouped by adding their stresses into the first one.
    ''' The largest column 8 ratio over both tables becomes ufs.pp, and its label, load type (2 for
    ''' ALR, 1 for all) and stresses are returned and copied into Punch.
    ''' </summary>
    Public Sub chkPunchShear(ByRef ds As Single, ByRef W_total As Single, ByRef VS As Single, ByRef UF As Single, ByRef FailLoad As String, ByRef LoadType As Single, ByRef PunchVmax As Single, ByRef PunchVdes As Single, ByRef shearA As Single, ByRef strix As String)
        Dim V_per_m_length As Single
        Dim MAX_NUM_LOADS As Single
        Dim MAX_NFL_TOTAL As Single
        'EC_intermediate
        Dim nu_Rdmax, ShearA_conc As Single
        Dim nu_Rdc, ShearA_control As Single
        Dim PY_PV As Single
        Dim summer_duty_oil As Single
        Dim LRloaddist As Single
        Dim LRload As Single
        Dim LRwidth As Single
        Dim LRlength As Single
        Dim LLoaddist As Single
        Dim LWidth As Single
        Dim Llength As Single
        Dim ALL_NO As Single
        Dim perim As Single
        Dim AREA As Single
        Dim V_Rdmax As Single
        Dim ip As Single
        Dim Fcu_limit As Single
        Dim Kfac As Single
        Dim dc As Single
        Dim Up As Single
        Dim LLdec As Single
        Dim LLdecD As Single
        Dim LL_perim As Single
        Dim nu_Rd As Single
        Dim nu_max As Single
        Dim nu_slabass As Single
        Dim FUDL As Single
        Dim PointL As Single
        Dim LR_no As Single
        Dim Up_LL_max As Single
        Dim rec As Single
        Dim a1 As Single
        Dim a2 As Single
        Dim ip1 As Single
        Dim ip2 As Single
        Dim D As Single
        Dim BP As Single
        Dim LL_reduced_loadg As Single
        Dim A As Single
        Dim shear_steel_area As Single
        Dim pd As Single
        Dim V_Rdc As Single
        Dim Up_LL As Single
        Dim ys As Single
        Dim LL_length As Single
        Dim LL_width As Single
        Dim yo As Single
        Dim ip_total As Single
        Dim LL_perim_Max As Single
        Dim DESIGN_REDUCED_LL As Single
        Dim LLGROUPFACTOR As Single
        Dim LL_perim_red As Single
        Dim Cont_alph As Single
        Dim PSI As Single
        Dim irat As Single
        Dim i As Single
        Dim y As Single
        Dim w As Single
        Dim L_RECT_COLUMN As Single
        Dim x As Single
        Dim nn As Single
        Dim sum As Single
        Dim dd As Single
        Dim e As Single
        Dim LLdec2 As Single
        Dim LL_perim1 As Single
        Dim b As Single
        Dim LL_area As Single
        Dim LL_perim2 As Single
        Dim c As Single
        Dim LL_area2 As Single
        Dim LL_area3 As Single
        Dim lL As Single
        Dim length1 As Single
        Dim length2 As Single
        Dim side As Single
        Dim W_live As Single
        Dim MAX_LOAD_AREA As Single
        Dim MAX_NUM_PERIM As Single
        Dim Area_side3 As Single
        Dim tot_length As Single
        Dim tot_perim As Single
        Dim Area_side2 As Single
        Dim Area_side1 As Single
        Dim max_Nd As Single
        Dim nu As Single
        Dim perimeter_shearing_area As Single
        Dim Multiplication_factor As Single
        Dim weight_per_lineal As Single
        Dim CAN_ELSTAB As Single
        Dim FAILED_CODE As Boolean
        Dim Eur_max_sofar As Single
        Dim Abpm As Single
        Dim lLR As Single
        Dim lx As Single


        ' Results are cleared before the early exit, so a slab with no loads leaves ufs.pp and
        ' these Punch fields at 0 and ufs.ns untouched.
        ufs.pp = 0

        Punch.shearA = 0
        Punch.punchVMax = 0
        Punch.punchVdes = 0

        'OutPutIntermediate
        Dim intershearArea As Single
        '**************************************************************************
        '*This code is form steel connections to compoite beam to elemnt support *
        '**************************************************************************

        V_per_m_length = 1000

        If NUMALL = 0 And NUMALR = 0 Then
            Exit Sub

        End If

        Dim lp As Single
        Dim lv As Single
        Dim ip_temp As Single
        Dim bp_Renamed As Single

        calcGeomData(lv, ip_temp, bp_Renamed, ds, BP)
        ' lp takes the fourth output of calcGeomData and adds spread on each side of the load
        ' rectangle in the all table.
        lp = ds

        Abpm = Bar.Apm

        ' The bar ratio Abpm / (10 * concrete depth above the deck) has a floor of 0.15; for
        ' example, Abpm 393 over a depth of 80 gives 0.491. ip is the fixed 0.15 that weights the
        ' load length in the all table.
        LLGROUPFACTOR = Math.Max(0.15, Abpm / (10 * (Slab.h - Deck.h)))
        ip = 0.15
        ' LL_length holds UKpsf.live and, multiplied by lLoad.ilo, is taken out of NS.udlT in both
        ' loops.
        LL_length = UKpsf.live

        For lLR = 1 To NUMALR

            LRloaddist = lLoad.ALR(lLR, 1)
            LRwidth = lLoad.ALR(lLR, 2)
            LRload = lLoad.ALR(lLR, 3)
            LRlength = lLoad.ALR(lLR, 4)

            'Work out duty and LL loading for this section

            'calc total LL on block and work out poa
            length1 = LRwidth

            ' lL is fixed at 1000 to size the ALR perimeter, and is reused later as the loop
            ' counter for the all table.
            lL = 1000
            ' Rows typed "L" use UKpsf.live; any other type uses UKpsf.sdead.
            If lLoad.ALRt(lLR) = "L" Then
                LL_area = UKpsf.live
            Else
                LL_area = UKpsf.sdead
            End If

            W_live = (NS.udlT - lLoad.ilo * LL_length) * 1 * LRwidth / 1000

            ' W_total is the distributed load over the row width plus the row distance times the
            ' chosen intensity. For example, NS.udlT - ilo * live = 5 over width 400 gives 2, plus
            ' 0.5 * 4 = 2, for a total of 4.
            LL_area2 = LRloaddist * 1 * LL_area

            '*****************************************
            '*ITERATION OF Lr point load DISTRIBUTION*
            '*****************************************
            W_total = W_live + LL_area2


            ' ds is reset to Slab.h - Bar.yr on every row, and that is what Punch.ds reports at
            ' the end.
            ds = Slab.h - Bar.yr

            irat = MIN(LLGROUPFACTOR, 3)

            'calc punching shear perimeter
            Kfac = MAX(400 / (Slab.h - Deck.h), 1)

            ' Kfac = MAX(400 / (Slab.h - Deck.h), 1), so a depth of 80 gives 5 and Kfac^(1/4) is
            ' about 1.5.
            Fcu_limit = MIN(Slab.fcu, 40)

            'calcultaed nu_umax
            nu_Rdmax = (0.79 * irat ^ (1 / 3) * Kfac ^ (1 / 4) / 1.25) * (Fcu_limit / 25) ^ (1 / 3)
            nu_Rdc = 0.8 * Math.Sqrt(Fcu_limit)

            ' The design stress is the smaller of the ratio-based formula and 0.8 * Sqrt(fcu),
            ' never above 5, and is then reduced by 20 percent for Slab.type 1.
            V_Rdmax = MIN(nu_Rdmax, nu_Rdc)
            V_Rdmax = MIN(V_Rdmax, 5)

            If Slab.type = 1 Then

                V_Rdmax = V_Rdmax * 0.8
            End If


            'get the shear area and shear stress
            'maybe need to put post run segs for loaded by other loads in this if statement
            'if not then proceed and handle in BS

            'If the length of the load is > 2.5*d^ 0.5 then chagne the punching shear perimeter
            'to be just the area
            LL_perim = 2 * lL

            'perimeter area
            shearA = LL_perim * (Slab.h - Deck.h)

            'allowable nu
            nu_Rd = V_Rdmax


            'Now work out actual stress for this segment
            nu_max = W_total * 1000 / shearA

            'Now put u factor in array
            lLoad.ALR(lLR, 6) = nu_Rd
            ' Every ALR row uses the same perimeter, 2 * 1000 times the depth above the deck. With
            ' depth 80, shearA is 160000, and W_total 4 gives a stress of 4000 / 160000 = 0.025.
            lLoad.ALR(lLR, 7) = nu_max
            lLoad.ALR(lLR, 8) = nu_max / nu_Rd

        Next

        ' Flags are cleared before grouping. A flagged row has already been merged into an earlier
        ' one and never heads a group.
        For lLR = 1 To NUMALR


            lLoad.ALRflg(lLR) = False

        Next

        For lLR = 1 To NUMALR


            If lLoad.ALRflg(lLR) = False Then

                lLoad.ALRc(lLR) = lLR
                For lx = lLR + 1 To NUMALR
                    ' Rows with the same width (column 2) and length (column 4) are merged. Their
                    ' stresses add into the first row, its label reads like "1 and 3", and its
                    ' ratio is recomputed against its own capacity; for example, 0.2 and 0.3
                    ' against 0.5 give 1.0. Merged rows keep their own column 8 and still enter
                    ' the maximum search.
                    If lLoad.ALR(lLR, 2) = lLoad.ALR(lx, 2) Then
                        If lLoad.ALR(lLR, 4) = lLoad.ALR(lx, 4) Then

                            lLoad.ALR(lLR, 7) = lLoad.ALR(lLR, 7) + lLoad.ALR(lx, 7)

                            nu_Rd = lLoad.ALR(lLR, 6)
                            lLoad.ALRc(lLR) = lLoad.ALRc(lLR) & " and " & lx
                            lLoad.ALRflg(lx) = True
                            lLoad.ALR(lLR, 8) = lLoad.ALR(lLR, 7) / nu_Rd
                        End If
                    End If
                Next

            End If
        Next


        For lLR = 1 To NUMALR

            ' The test is strictly greater, starting from 0, so ties keep the earlier row and no
            ' ratio of 0 or below is reported. Columns 9 to 12 are copied as they stand; this
            ' routine writes only columns 6 to 8.
            If lLoad.ALR(lLR, 8) > ufs.pp Then
                ufs.pp = lLoad.ALR(lLR, 8)
                FailLoad = lLoad.ALRc(lLR)
                LoadType = 2
                PunchVmax = lLoad.ALR(lLR, 7)
                PunchVdes = lLoad.ALR(lLR, 6)
                UF = ufs.pp
                '
                'EC_intermediate
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.ALR(lLR, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.ALR(lLR, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.ALR(lLR, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.ALR(lLR, 12)

            End If

        Next

        For lL = 1 To NUMALL

            PointL = lLoad.all(lL, 1)
            LL_width = lLoad.all(lL, 2)
            LLoaddist = lLoad.all(lL, 3)

            b = lLoad.all(lL, 4)
            ' length1 is column 5 minus column 4. Cont_alph then averages ip and LLGROUPFACTOR,
            ' weighted by length and width. For example, 300 and 100 with a factor of 0.5 give (45
            ' + 50) / 400 = 0.2375; zero length and width make this 0/0.
            a2 = lLoad.all(lL, 5)

            'new load distribution length
            length1 = a2 - b

            'new load width spread
            length2 = LL_width

            'average distribution width
            Cont_alph = (ip * length1 + LLGROUPFACTOR * length2) / (length1 + length2)

            'calc total LL on block and work out poa
            If lLoad.ALLt(lL) = "L" Then
                LL_area = UKpsf.live
            Else
                LL_area = UKpsf.sdead

            End If

            ' The distributed part covers the whole loaded rectangle, length1 * length2 / 1000^2.
            ' The second part scales PointL by length1 / 1000 and the chosen intensity.
            W_total = ((NS.udlT - lLoad.ilo * LL_length) * length1 * length2) / (1000 ^ 2) + PointL * length1 / 1000 * LL_area
            '*****************************************
            '*ITERATION OF L POINT LOAD DISTRIBUTION*
            '*****************************************


            ds = Slab.h - Bar.yr

            ' Here the ratio in the stress formula is Cont_alph capped at 3, where the ALR loop
            ' uses the group factor directly.
            irat = MIN(Cont_alph, 3)

            'calc punching shear perimeter
            Kfac = MAX(400 / (Slab.h - Deck.h), 1)

            'end of new method
Now_seg:

            Fcu_limit = MIN(Slab.fcu, 40)
            V_Rdmax = MIN(0.79 * irat ^ (1 / 3) * Kfac ^ (1 / 4) / 1.25 * (Fcu_limit / 25) ^ (1 / 3), 0.8 * Fcu_limit ^ 0.5)

            V_Rdmax = MIN(V_Rdmax, 5)

            If Slab.type = 1 Then
                V_Rdmax = V_Rdmax * 0.8
            End If

            'get the shear area and shear stress
            'maybe need to put post run segs for loaded by other loads in this if statement
            'if not then proceed and handle in BS

            'gets LL_area and W_total

            ip_total = 2 * (length1 + length2 + 2 * lp + 2 * (Slab.h - Deck.h))

            'If the length of the load is > 2.5*d^ 0.5 then chagne the punching shear perimeter
            'to be just the area
            LL_perim_red = 2 * (length2 + LLoaddist + (length1 + LLoaddist))

            'perimeter area
            shearA = ip_total * (Slab.h - Deck.h)
            ' shearA, set just above, wraps the rectangle with lp and the depth on each side: 2 *
            ' (l1 + l2 + 2 * lp + 2 * depth). For example, 300, 100, lp 50 and depth 80 give 1320,
            ' so shearA = 1320 * 80 = 105600.
            intershearArea = LL_perim_red * (Slab.h - Deck.h)

            'allowable nu
            nu_Rd = V_Rdmax

            'Now work out actual stress for this side
            nu_max = W_total * 1000 / shearA
            nu_slabass = W_total * 1000 / intershearArea

Punch_side_nosiding:
            'Now put u factor in array
            lLoad.all(lL, 6) = nu_Rd
            ' Columns 6 to 8 mirror the ALR table: capacity, W_total * 1000 / shearA, and their
            ' ratio.
            lLoad.all(lL, 7) = nu_max
            lLoad.all(lL, 8) = nu_max / nu_Rd


        Next

        'loop through rows and calc u if not zero, if zero neg means divide form zero)
        For lL = 1 To NUMALL

            lLoad.ALLflg(lL) = False

        Next

        For lL = 1 To NUMALL

            If lLoad.ALLflg(lL) = False Then

                lLoad.ALLc(lL) = lL
                For lx = lL + 1 To NUMALL
                    ' Grouping in this table needs the width and both positions (columns 2, 4 and
                    ' 5) to match.
                    If lLoad.all(lL, 2) = lLoad.all(lx, 2) Then
                        If lLoad.all(lL, 4) = lLoad.all(lx, 4) Then
                            If lLoad.all(lL, 5) = lLoad.all(lx, 5) Then


                                lLoad.all(lL, 7) = lLoad.all(lL, 7) + lLoad.all(lx, 7)
                                nu_Rd = lLoad.all(lL, 6)
                                lLoad.ALLc(lL) = lLoad.ALLc(lL) & " and " & lx
                                lLoad.ALLflg(lx) = True
                                lLoad.all(lL, 8) = lLoad.all(lL, 7) / nu_Rd
                            End If
                        End If
                    End If
                Next

            End If
        Next


        For lL = 1 To NUMALL

            ' ufs.pp already holds the largest ALR ratio, so an all row wins only if its ratio is
            ' strictly larger, and LoadType then becomes 1.
            If lLoad.all(lL, 8) > ufs.pp Then
                ufs.pp = lLoad.all(lL, 8)
                FailLoad = lLoad.ALLc(lL)
                LoadType = 1
                PunchVmax = lLoad.all(lL, 7)
                PunchVdes = lLoad.all(lL, 6)
                UF = ufs.pp

                'EC_Intermediate

                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax = lLoad.all(lL, 9)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc = lLoad.all(lL, 10)
                rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc = lLoad.all(lL, 11)
                rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control = lLoad.all(lL, 12)

            End If
        Next

        '
        'EC_intermediate
        Punch.ds = ds
        ' ds, W_total and shearA hold whatever the last processed row left, which need not be the
        ' governing row picked above.
        Punch.W_total = W_total
        Punch.VS = VS
        Punch.failLoad = FailLoad
        Punch.loadType = LoadType
        Punch.punchVMax = PunchVmax
        Punch.punchVdes = PunchVdes
        Punch.shearA = shearA
        Punch.nu_Rdmax = rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdmax
        Punch.nu_Rdc = rslt_intermediate.EC_NS_slab_Punch_shear.nu_Rdc
        Punch.ShearA_conc = rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_conc
        Punch.ShearA_control = rslt_intermediate.EC_NS_slab_Punch_shear.ShearA_control

        ' ufs.ns rises only if the governing punching ratio exceeds it.
        If ufs.ns < ufs.pp Then
            ufs.ns = ufs.pp
        End If

    End Sub
    ''' <summary>
    ''' Combined negative moment and web crushing check, run only for conStage 1 and not for an
    ''' unpropped single span. For unequal double or continuous unpropped spans it moves part of
    ''' CS.Man into the span first; every other remaining case copies CS.Man and CS.Va. Either way
    ''' it writes CS.ManW and CS.VaW, which chkBM and chkBMV read, and it divides by CS.Pw from
    ''' chkWebCrush.
    ''' </summary>
    Public Sub chkWCandBM(ByRef Fail As Boolean, ByRef strix As String)
        Dim AS_VA As Single
        Dim ILEFAC As Single
        Dim Mr0 As Single
        Dim dp As Single
        Dim MrP As Single

        'We only need this if no composite action F=0
        If conStage <> 1 Then
            Exit Sub
        End If

        'AS per EC4 1.1 9.7.1.5 combined vertical shear and bending



        If SpanType = spanType_index.stSINGLE And Deck.Prop = 0 Then
            Exit Sub

        Else
            '*Moment
            MrP = CS.MrN * Deck.py / Deck.pyR
            ' MrP holds the rescaled CS.MrN, the divisor for CS.ManW, and Mr0 the rescaled CS.MrP,
            ' compared with CS.MaPn. dp is Deck.Leff, which turns the removed moment into a shear
            ' change.
            Mr0 = CS.MrP * Deck.py / Deck.pyR

            '*shear
            dp = Deck.Leff

            ''''''''''''''''''''''''''''''''''''''''''''''''''''

            If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then
                '    'no need to reduce mmV because that has been used as the capacity
                '    'also need to increase vertical shear here as it is maxed at L/2

                'NEEDS TO BECBALCULATED IN MOMENTCHEKCING AS WE DONT KNOW THE SIGN OF THE MOMENT
                'IF IT ISALWAYS CRITICAL WITH THE SAME SIGN EG ONLY SOGGING (mul CS by -1 for hog check

                If (Deck.Prop = 0) Then


                    If Mr0 > CS.MaPn Then
                        ' Spare positive resistance, Mr0 - CS.MaPn, is expressed as a percentage
                        ' of CS.Man, doubled, and capped at pdlim. For example, Mr0 6, MaPn 5 and
                        ' Man 8 give 2 * 1 / 8 * 100 = 25, cut to 20 if pdlim is 20.
                        ILEFAC = 2 * (Mr0 - CS.MaPn) / CS.Man * 100
                        ILEFAC = Math.Min(ILEFAC, pdlim)
                    Else
                        ILEFAC = 0
                    End If

                    ' At 20 percent, CS.ManW = 0.8 * Man and CS.VaW falls by 0.2 * Man / Leff * 2;
                    ' CS.pdist records the percentage. With no spare resistance, ILEFAC is 0 and
                    ' both values equal the originals.
                    CS.ManW = (1 - ILEFAC / 100) * CS.Man
                    CS.VaW = CS.Va - (ILEFAC) / 100 * CS.Man / dp * 2
                    CS.pdist = ILEFAC
                Else
                    CS.ManW = CS.Man
                    CS.VaW = CS.Va
                End If
            Else
                CS.ManW = CS.Man
                CS.VaW = CS.Va
            End If

            'work out utiliisation factors
            ufs.ee = (CS.ManW / MrP + CS.VaW / CS.Pw) / 1.25

            ' ufs.ee adds the moment and web crushing ratios and divides by 1.25, so ratios of 0.7
            ' and 0.55 give 1.0.
            If ufs.cs < ufs.ee Then
                ufs.cs = ufs.ee
            End If


        End If


    End Sub


    ''' <summary>
    ''' Quadratic moment and shear interaction, gated the same way as chkWCandBM. Unequal double or
    ''' continuous spans use CS.Man and CS.VaM; other cases use CS.ManW and half of CS.VaW. It
    ''' divides by CS.Vr, so chkWCandBM and chkV have to run first.
    ''' </summary>
    Public Sub chkBMV(ByRef Fail As Boolean, ByRef strix As String)
        Dim MrP As Single

        'We only need this if no composite action F=0
        If conStage <> 1 Then
            Exit Sub
        End If

        'AS per EC4 1.1 9.7.1.5 combined vertical shear and bending
        If SpanType = spanType_index.stSINGLE And Deck.Prop = 0 Then
            Exit Sub

        Else

            'work out Mr assuming positive bending (sagging exists)

            MrP = CS.MrN * Deck.py / Deck.pyR
        End If


        If SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01 Then
            'no need to reduce mmV because that has been used as the capacity
            'also need to increase vertical shear here as it is maxed at L/2

            ufs.dd = (CS.Man / MrP) ^ 2 + (CS.VaM / CS.Vr) ^ 2
        Else

            ' Example: a moment ratio of 0.6 and a shear ratio of 0.5 give 0.36 + 0.25 = 0.61. The
            ' sum of squares itself is stored, not its root.
            ufs.dd = (CS.ManW / MrP) ^ 2 + (CS.VaW / 2 / CS.Vr) ^ 2
        End If


        If ufs.cs < ufs.dd Then
            ufs.cs = ufs.dd
        End If

    End Sub

    ''' <summary>
    ''' Compares CS.def with a span-based or absolute limit. With more than one span it also runs an
    ''' interaction check at the internal support through dorsaRix.EC_slab_section_check, whose
    ''' ratio and returned moment and shear go to ufs.i2, ufs.i21 and ufs.i22.
    ''' </summary>
    Public Sub chkCSDeflection(ByVal nospans As Integer, ByRef Fail As Boolean, ByRef strix As String)

        Dim CSlimitL As Single
        '*****************************
        '*CALCULATE CS SERVICSABILITY*
        '*****************************
        '*Chekc serviceability in shear and in bending for composite slab


        If CS.def = CS.def1 Then
            ' When CS.def equals CS.def1, the nP pair of limits applies; otherwise cdL and cdLA
            ' apply. The limit is the smaller of the span over the ratio and the absolute value:
            ' Leff 3 with ratio 180 gives 16.67, which an absolute limit of 20 leaves unchanged.
            CSlimitL = Math.Min(Deck.Leff * 1000 / lLoad.cdLnP, lLoad.cdLAnP)
        Else
            CSlimitL = Math.Min(Deck.Leff * 1000 / lLoad.cdL, lLoad.cdLA)
        End If

        'now we have selected a critical deflection limit depending on the construction sequence just use it to calc the uf
        ufs.ii = CS.def / CSlimitL

        ' ufs.def keeps the largest ratio from this check and the other deflection and vibration
        ' checks.
        If ufs.ii > ufs.def Then
            ufs.def = ufs.ii

        End If

        '****
        '****MOVE MULTIPLE SPAN EC CALCS TO HERE
        If nospans > 1 Then
            '********************
            '*Set default values*
            '********************

            'Pass shear and moment capacities and work out interaction
            Dim w_a As Double
            Dim Va As Double
            Dim ManSLS As Double
            Dim VaSLSMaxHog As Double
            Dim ManSLSMaxReact As Double
            Dim VaSLS As Double
            Dim uf_i As Double
            Dim MnSLS_ret As Double
            Dim VASLS_RET As Double

            Dim EC4 As New dorsaRix.EC_slab_section_check

            w_a = Deck.MrN
            Va = Deck.Pw
            ManSLS = CS.ManSLS
            VaSLSMaxHog = CS.VaSLSMaxHog
            ManSLSMaxReact = CS.ManSLSMaxReact
            VaSLS = CS.VaSLS
            ' The three results are set to NaN before the call.
            uf_i = Double.NaN
            MnSLS_ret = Double.NaN
            VASLS_RET = Double.NaN


            Dim wc_UF As Single = 1.25
            ' The 1.25 factor passed on can be overridden per project through the meta property
            ' web_crushing_combined_uf.
            If MB.Tools.MetaPropertyExtender.HasMetaProperty(PrisaviaProject, "web_crushing_combined_uf") Then
                wc_UF = MB.Tools.MetaPropertyExtender.GetMetaProperty(PrisaviaProject, "web_crushing_combined_uf")
            End If

            Call EC4.EC_SLS_slab_interaction_at_internal_support(ManSLS, VaSLSMaxHog, ManSLSMaxReact, VaSLS, w_a, Va, uf_i, MnSLS_ret, VASLS_RET, strix, wc_UF)

            '
            ufs.i2 = uf_i
            ufs.i21 = MnSLS_ret
            ufs.i22 = VASLS_RET
            '
        Else
            '
            ufs.i2 = 0
            ' With one span, all three results are 0.
            ufs.i21 = 0
            ufs.i22 = 0
            '
        End If


    End Sub

    ''' <summary>
    ''' Two deflection checks, each feeding ufs.def. NS.def alone is checked against the idL limits,
    ''' and NS.defpr + NS.defA + NS.def against the tdL limits. Each limit is the smaller of
    ''' Slab.Leff * 1000 / ratio and the absolute value.
    ''' </summary>
    Public Sub chkNSDeflection(ByRef Fail As Boolean, ByRef strix As String)

        Dim NS_defA_limit As Single

        '****************************************************************************
        '*ENSURE SLAB MEETS INITIAL DEFLECTION LIMIT SAME AS BS5950(SAME AS MANUF)*
        '****************************************************************************

        NS_defA_limit = Math.Min(Slab.Leff * 1000 / lLoad.idL, lLoad.idLA)
        ufs.jj = NS.def / NS_defA_limit

        If ufs.jj > ufs.def Then
            ufs.def = ufs.jj
        End If


        '********************************************************
        '*THEN CALCULATE REQUIRED NA SLAB QUASI DEF (+ pre-cast)*
        '********************************************************

        NS_defA_limit = Math.Min(Slab.Leff * 1000 / lLoad.tdL, lLoad.tdLA)
        ' Example: Leff 3.5 with tdL 250 gives a limit of 14, so deflections 2 + 4 + 6 give 12 /
        ' 14 = 0.857 when tdLA is at least 14.
        ufs.kk = (NS.defpr + NS.defA + NS.def) / NS_defA_limit

        If ufs.kk > ufs.def Then
            ufs.def = ufs.kk
        End If

    End Sub

    ''' <summary>
    ''' The frequency is 18 / Sqrt(NS.defD), so NS.defD 9 gives 6, and ufs.ll = lLoad.NFL /
    ''' frequency, so NFL 4 gives 0.667. A zero NS.defD gives infinite frequency and a ratio of 0.
    ''' </summary>
    Public Sub chkDynamics(ByRef Fail As Boolean, ByRef frequency As Single, ByRef strix As String)
        Dim NFL As Single
        '****************************
        '*PERFORM DYNAMIC VIBRATION *
        '****************************
        Slab.Frequency = 18 / Math.Sqrt(NS.defD)
        NFL = lLoad.NFL / (Slab.Frequency)
        ufs.ll = NFL

        If ufs.ll > ufs.def Then
            ufs.def = ufs.ll
        End If

    End Sub

    ''' <summary>
    ''' Fire check. It works out the fire spans and effective length, the fire load FIL and the slab
    ''' weight SLW, then loops. For fire periods over 30, or fibre slabs, each pass calls BSFire
    ''' routines that take yp and db among their arguments; those values set Fire.Mr and the ratio
    ''' ufs.mm, and fibre slabs add moment and bond ratios from Fire fields. A pass may adjust w_s
    ''' or fx and run once more, ufs.Fire keeps the largest ratio, and any call that sets
    ''' lError_Code ends the routine.
    ''' </summary>
    Public Sub chkFire_BS(ByRef Fail As Boolean, ByRef FIL1 As Single, ByRef FIL2 As Single, ByRef SLW As Single, ByRef clearSpan As Single)

        Dim a As Single
        Dim b As Single
        Dim Fc1 As Single
        Dim Py_v As Single
        Dim Py_m As Single
        Dim yp As Single
        Dim area As Single
        Dim Intertia As Single
        Dim yb As Single
        Dim Ab As Single
        Dim db As Single
        Dim sectionT As String
        Dim deckname As String
        Dim h As Single
        Dim st As Single
        Dim wtr As Single
        Dim wcr As Single
        Dim bl As Single
        Dim sumslab As Single
        Dim prd As Single
        Dim slabtype As Single
        Dim t As Single
        Dim tp As Single
        Dim Ap As Single
        Dim Abp As Single
        Dim dp As Single
        Dim Mr_alt As Single
        Dim mu_bar As Single
        Dim mu_slab As Single
        Dim prop As String
        Dim FailS As Boolean
        Dim matp As Single
        Dim pp As Single
        Dim Xx As Single
        Dim Leff1 As Single
        Dim fO As Single
        Dim k As Single
        Dim Min_span_if_Prop As Single
        Dim w_s As Single
        Dim fx As Single
        Dim Y As Single
        Dim lp As Single
        Dim hr As Single
        Dim ufMr As Single
        Dim FL As Single
        Dim L_shortest As Single
        Dim M_udl As Single
        Dim temp_yp As Single
        Dim temp_db As Single
        Dim temp_dp As Single
        Dim OverTurningUF1 As Single

        Dim W_dummy As Single
        Dim Iterator As Integer = 1
        Dim iter As Integer

        ' Fail and Out_fibre are reset so that they reflect only this run.
        Fail = False
        Out_fibre = False
        If SpanType = spanType_index.stMULTIPLE Then
            ' For multiple spans, the second span is forced equal to the first.
            SPAN2 = SPAN1
        End If

        clearSpan = SPAN - (SupWidth / 1000)
        ' clearSpan subtracts SupWidth / 1000 from SPAN. The Fire spans instead multiply by 1000
        ' and subtract SupWidth with a floor of 150, so SPAN1 3.0 with SupWidth 100 gives 2850.
        If SupWidth < 150 Then
            Fire.Span1 = SPAN1 * 1000 - 150
            Fire.Span2 = SPAN2 * 1000 - 150
        Else
            Fire.Span1 = SPAN1 * 1000 - SupWidth
            Fire.Span2 = SPAN2 * 1000 - SupWidth
        End If


        If SpanType = spanType_index.stDOUBLEorCONTINUOUS Or SpanType = spanType_index.stMULTIPLE Then
            If Slab.reinfType = reinforcement_type.rtFibre And Fibre.Flag Then
                ' With flagged fibre on double, continuous or multiple spans, the longer span goes
                ' to Span1 and the shorter to Span2. Here the deduction is the actual SupWidth,
                ' even below 150.
                Fire.Span1 = MAX(SPAN1, SPAN2) * 1000 - SupWidth
                Fire.Span2 = MIN(SPAN1, SPAN2) * 1000 - SupWidth
            End If
            ' Fire.FibreSpan is the sum of both spans here and Span1 alone for a single span.
            Fire.FibreSpan = Fire.Span1 + Fire.Span2
        ElseIf SpanType = spanType_index.stSINGLE Then
            Fire.FibreSpan = Fire.Span1
        End If

        ' A Deep_Deck adds half the support and bearing widths to clearSpan for conType 2, or the
        ' bearing width otherwise. Shallow decks take SPAN less the support width capped at 0.15.
        ' Fire.Leff never exceeds SPAN.
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            If conType = 2 Then
                Leff1 = clearSpan + (SupWidth + Deck.bearingW) / 2 / 1000
            Else

                Leff1 = clearSpan + (Deck.bearingW / 1000)
            End If

        Else

            Leff1 = SPAN - MIN(SupWidth / 1000, 0.15)
        End If

        Fire.Leff = Math.Min(Leff1, SPAN)
        Xx = Fire.Leff
        Fire.clearSpan = clearSpan

        ' pp (1 or 2) decides below whether Fire.Mr is yp alone or yp combined with db. Deep decks
        ' use 2 unless conType is 1; shallow decks use 2 only with Fire.Meth 2 on double,
        ' continuous or multiple spans.
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            If conType = 1 Then
                pp = 1

            Else
                pp = 2
            End If

        Else

            If Fire.Meth = 2 Then
                If SpanType = spanType_index.stSINGLE Then
                    pp = 1

                ElseIf SpanType = spanType_index.stDOUBLEorCONTINUOUS Then
                    pp = 2

                ElseIf SpanType = spanType_index.stMULTIPLE Then
                    pp = 2

                End If
            Else
                pp = 1
            End If
        End If

        '*Calculate load effects at fire limit state
        FIL1 = UKpsf.Fire * Fire.Pro * lLoad.ilo

        Fire.ilo = lLoad.ilo
        Fire.ilp = lLoad.ilp

        ' FIL1 applies UKpsf.Fire and Fire.Pro to lLoad.ilo, and FIL2 carries the rest of ilo plus
        ' all of lLoad.ilp. For example, ilo 5, Pro 0.8, Fire 0.5 and ilp 1 give 2 + 2 = 4.
        FIL2 = (1 - Fire.Pro) * lLoad.ilo + lLoad.ilp

        'tfl
        FIL = FIL1 + FIL2

        ' The ponding concrete term is scaled by Slab.rhoD / Slab.rhoW.
        SLW = lLoad.dld + lLoad.dlc_SuperPonding * Slab.rhoD / Slab.rhoW + lLoad.reinft + lLoad.scs + lLoad.sfi + lLoad.ssd
        W_dummy = FIL + SLW

        ' Fire.Ma is set only when there are no ALL or ALR loads, as W * Leff^2 / 8 (W 8 on Leff 4
        ' gives 16). Otherwise the existing Fire.Ma is used.
        If NUMALL = 0 And NUMALR = 0 Then
            Fire.Ma = W_dummy * Xx ^ 2 / 8
        End If
        ' w_s and fx start at 0.5 and are passed to FireShallow; the end of a pass may change one
        ' of them before a second pass.
        w_s = 0.5
        fx = 0.5

        iter = 1

        Do

            ' Section values are recomputed only for periods above 30 or for fibre slabs;
            ' otherwise yp and db keep their current values.
            If Fire.prd > 30 Or Slab.reinfType = reinforcement_type.rtFibre Then

                '*****************************
                '*CALC CONCRETE COMPRESSION *
                '*****************************

                'fire.Meth
                '1-fibrous method
                '2-2 strip method
                '3-perfectly plastic method
                If Fire.Meth = 2 Then
                    ' Fire.Meth 2 selects material set 3 with fixed strengths 26.8 and 600; any
                    ' other method uses 0.67 * fcu and Mesh.py. barpy is Bar.py either way.
                    matp = 3

                Else
                    matp = 1

                End If

                If matp = 1 Then
                    Py_v = 0.67 * Slab.fcu   'EC_intermediate
                    barpy = Bar.py
                    Py_m = Mesh.py
                Else
                    Py_v = 26.8
                    barpy = Bar.py
                    Py_m = 600
                End If

                If typeofdeck = typeofdeck_index.Shallow_Deck Then

                    '*****************************

                    '*SHALLOW DECK (COLLAPSIBLE TYPE CONC FLOOR)*

                    '*****************************

                    'type
                    sectionT = Deck.Name
                    h = Deck.h 'EC_intermediate
                    st = Deck.st 'EC_intermediate
                    wtr = Deck.wtr ' EC_intermediate
                    wcr = Deck.wcr ' EC_intermediate

                    ' bl is the pitch less wcr. deckname is "A" when the two widths add to more
                    ' than the pitch, and "B" otherwise.
                    bl = st - wcr ' EC_intermediate
                    If Deck.wcr + Deck.wtr > Deck.st Then
                        deckname = "A"  'EC_intermediate
                    Else
                        deckname = "B"  'EC_intermediate
                    End If
                    t = Deck.t
                    prd = Fire.prd
                    slabtype = Slab.type
                    sumslab = Slab.h
                    Ap = Mesh.A

                    cover = Mesh.cover
                    Abp = Bar.dia
                    barpos = Bar.yr
                    ' The deck strength passed to FireShallow is capped at 350.
                    deckpy = MIN(350, Deck.py)

                    'work out is factored for material fy
                    'work out failure if UDL not failed

                    'NEW PUT ACTUAL DEPTH

                    'CALL BS5950:PART8(fire.Meth=1,honey comb or fire,slab thickness)
                    If Deck.Prop = 0 Then
                        prop = "n"

                    Else
                        prop = "y"

                    End If

                    ' EC_intermediate: explanation box need to say what case it's using
                    ' from the deck library
                    If Slab.reinfType = reinforcement_type.rtFibre And Bar.dia = 0 Then

                        ' EC_intermediate abp - when this is zero then the shallow deck v is called with no adjustments above
                        Call BSFire.ABF(Fail)
                        ' Fibre without bars runs ABF only, fibre with bars runs ABF then
                        ' FireShallow, and other reinforcement runs FireShallow only. Every call
                        ' is followed by a test of lError_Code that leaves the routine without
                        ' updating ufs.Fire.
                        If lError_Code Then
                            Exit Sub
                        End If

                    ElseIf Slab.reinfType = reinforcement_type.rtFibre And Bar.dia <> 0 Then
                        Call BSFire.ABF(Fail)
                        If lError_Code Then
                            Exit Sub
                        End If
                        Call BSFire.FireShallow(sectionT, h, st, wtr, wcr, bl, deckname, t, prd, slabtype, sumslab, Ap, cover, Abp, barpos, barpy, Py_m, Py_v, deckpy, prop, matp, yp, db, w_s, fx, Iterator)
                        If lError_Code Then
                            Exit Sub
                        End If
                    Else
                        Call BSFire.FireShallow(sectionT, h, st, wtr, wcr, bl, deckname, t, prd, slabtype, sumslab, Ap, cover, Abp, barpos, barpy, Py_m, Py_v, deckpy, prop, matp, yp, db, w_s, fx, Iterator)
                        If lError_Code Then
                            Exit Sub
                        End If
                    End If

                Else

                    '*****************************
                    '*DEEP DECK (TRAY TYPE CONC FLOOR)*
                    '*****************************
                    slabtype = Slab.type
                    'CALL BSS8110:PART8RULES FOR DESIGN OF CONCRETE SLABS/FLOORS ON SUPPORTING RIBS  (collapsible floor (FIG3.4a))
                    prd = Fire.prd

                    Ap = Mesh.A

                    Ab = Bar.dia

                    dp = Bar.yr
                    cover = Mesh.cover
                    sumslab = Slab.h
                    hr = Deck.h

                    ' Deep decks dispatch on the profile height. Only 225 and 210 have routines;
                    ' any other height calls nothing and leaves yp and db unchanged.
                    Select Case hr

                        Case 225
                            Call BSFire.Fire225(Py_v, sumslab, barpy, Py_m, slabtype, prd, Ap, Ab, dp, cover, yp, db) 'EC_intermediate

                        Case 210
                            Call BSFire.Fire210(Py_v, sumslab, barpy, Py_m, slabtype, prd, Ap, Ab, dp, cover, yp, db) 'EC_intermediate

                    End Select

                End If

            End If


            '*************************************************************
            '*WORK OUT MOMENT RESISTANCE OF THE SLAB AT FIRE LIMIT STATE *
            '*************************************************************
            If Slab.reinfType <> 0 Or Slab.reinfType = reinforcement_type.rtFibre And Bar.dia <> 0 Then
                ' The enclosing test relies on And binding tighter than Or, so this block runs for
                ' any non-zero reinfType, or for fibre with bars. The fibre test adds a case only
                ' if rtFibre is 0.
                If Fire.prd > 30 Then

                    If pp = 1 Then
                        Fire.Mr = yp
                    Else
                        ' For pp 2, Fire.Mr is the larger root of M^2 - S * M + db^2 / 16 = 0,
                        ' where S = yp + db / 2. This reduces to (S + Sqrt(yp * (yp + db))) / 2,
                        ' so yp 10 and db 8 give (14 + 13.42) / 2 = 13.71.
                        Fire.Mr = (16 * (yp + (db / 2)) + Math.Sqrt(256 * (yp + (db / 2)) ^ 2 - 64 * db ^ 2)) / 32
                    End If

                    Fire.Msag = yp
                    Fire.Mhog = db

                ElseIf Fire.prd = 30 Then
                    ' At a period of exactly 30, the moment is zeroed and Mr is set to 1, so the
                    ' ratio is 0.
                    Fire.Ma = 0
                    Fire.Mr = 1
                End If

                '*****************
                'WORK OUT UC FOR FIRELOAD plus self weight plus super dead full span
                '*****************

                ufMr = Fire.Ma / Fire.Mr

                ' With flagged fibre, the bar-based ratio is held in Fire.UFbar for the later
                ' comparison; otherwise it becomes ufs.mm directly.
                If Slab.reinfType = reinforcement_type.rtFibre And Fibre.Flag Then
                    Fire.UFbar = ufMr
                Else
                    ufs.mm = ufMr
                End If
                ' Fire.upLift stays -99 unless a shallow, double or continuous, Meth 2 case sets
                ' it: -1 for equal spans, otherwise (db - FL * L^2 / 2) / L floored at 0, with L
                ' the shorter span. For example, FL 2 on L 3 gives M_udl 9, and db 12 then gives
                ' 1.
                Fire.upLift = -99

                If (typeofdeck = typeofdeck_index.Shallow_Deck And SpanType = spanType_index.stDOUBLEorCONTINUOUS) And Fire.Meth = 2 Then
                    If Math.Abs(SPAN1 - SPAN2) < 0.01 Then
                        Fire.upLift = -1
                    Else
                        FL = FIL + SLW
                        L_shortest = MIN(SPAN1, SPAN2)
                        M_udl = FL * L_shortest ^ 2 / 2
                        Fire.upLift = (db - M_udl) / L_shortest
                        Fire.upLift = MAX(0, Fire.upLift)
                    End If
                End If
            End If
            '

            If Slab.reinfType = reinforcement_type.rtFibre And Fibre.Flag Then
                'work out reserve moment of resistance in terms of web reacton force
                Fire.upLift = -99 'just in case
                ' When Pass is False, a sagging failure forces UF1 to at least 1.01, and a hogging
                ' failure forces UF2 to at least 1.01. The hogging case also lifts
                ' Fire.Adj_mom(segS) to 1.01 * Max_mom if it was below Max_mom.
                If Pass = False Then
                    If SagFail Then
                        'EC_intermediate
                        'NEG as mult is the other way
                        Fire.UF1 = (Fire.Adj_mom(Max_Stat)) / ((Min_mom))
                        If Fire.UF1 < 1.01 Then
                            Fire.UF1 = 1.01
                        End If
                    Else
                        Fire.UF1 = (Fire.Adj_mom(Max_Stat)) / ((Min_mom))
                    End If

                    If HogFail Then
                        Fire.UF2 = (Fire.Adj_mom(segS)) / ((Max_mom))
                        If Fire.UF2 < 1.01 Then
                            Fire.UF2 = 1.01
                            If Fire.Adj_mom(segS) < Max_mom Then
                                Fire.Adj_mom(segS) = 1.01 * Max_mom
                            End If
                        End If
                    Else
                        Fire.UF2 = (Fire.Adj_mom(segS)) / ((Max_mom))
                    End If
                    If SagFail Then
                        Fire.UF_bond = Fire.FBond(Bond_Stat) / (FBond_Lim)
                    Else
                        Fire.UF_bond = Fire.FBond(Bond_Stat) / (FBond_Lim)
                    End If
                    ' The bond ratio joins the maximum only when numAD or numPtL is non-zero.
                    If numAD <> 0 Or numPtL <> 0 Then
                        ufMr = MAX(MAX(Fire.UF1, Fire.UF2), Fire.UF_bond)
                    Else
                        ufMr = MAX(Fire.UF1, Fire.UF2) 'EC_intermediate
                    End If
                Else

                    ' When Pass is True, a single span uses Adj_mom(segS) over Min_mom, other
                    ' spans take both moment ratios, and no floor of 1.01 is applied.
                    If SpanType = spanType_index.stSINGLE Then
                        Fire.UF1 = (Fire.Adj_mom(segS)) / ((Min_mom))
                        Fire.UF_bond = Fire.FBond(Bond_Stat) / (FBond_Lim)
                        If numAD <> 0 Or numPtL <> 0 Then
                            ufMr = MAX(Fire.UF1, Fire.UF_bond)
                        Else
                            ufMr = Fire.UF1

                        End If
                    Else
                        Fire.UF1 = (Fire.Adj_mom(Max_Stat)) / ((Min_mom))
                        Fire.UF2 = (Fire.Adj_mom(segS)) / ((Max_mom))
                        Fire.UF_bond = Fire.FBond(Bond_Stat) / (FBond_Lim)
                        If numAD <> 0 Or numPtL <> 0 Then
                            ufMr = MAX(MAX(Fire.UF1, Fire.UF2), Fire.UF_bond)
                        Else
                            ufMr = MAX(Fire.UF1, Fire.UF2)  'EC_intermediate

                        End If
                    End If

                End If
                ' Without bars, the fibre ratio becomes ufs.mm and Out_fibre is set; with bars, it
                ' is held in Fire.UFfib.
                If Bar.dia = 0 Then
                    ufs.mm = ufMr
                    Out_fibre = True
                Else
                    Fire.UFfib = ufMr
                End If

            End If

            If Slab.reinfType = reinforcement_type.rtFibre And Bar.dia <> 0 And Fibre.Flag Then
                ' Fibre with bars keeps the smaller of the fibre and bar ratios (0.8 and 1.1 give
                ' 0.8), and Out_fibre is set when the fibre ratio is the one kept.
                ufs.mm = MIN(Fire.UFfib, Fire.UFbar)
                If ufs.mm <> Fire.UFbar Then
                    'out-fibre issue
                    Out_fibre = True
                End If

            End If
            ' ufs.Fire only increases, so a second pass can raise it but never lower it.
            ufs.Fire = MAX(ufs.mm, ufs.Fire)


            'EC_intermediate
            temp_yp = Fire.Mr
            temp_db = db
            temp_dp = yp

            Dim OverTurning_M_reserve As Single

            ' Fire.Mr, db and yp decide whether a second pass runs; the reserve used in the second
            ' test is 9/16 of Fire.Mr.
            OverTurning_M_reserve = 9 * temp_yp / 16

            If Iterator = 1 Then
                If temp_yp > temp_db Then

                    ' If Fire.Mr exceeds db, w_s becomes MAX(0.7, db / Mr) - 0.4, so Mr 10 with db
                    ' 6 gives 0.3 and with db 8 gives 0.4.
                    OverTurningUF1 = MAX(0.7, temp_db / temp_yp)

                    w_s = OverTurningUF1 - 0.4

                    ' Iterator becomes iter + 1, which is 2 after the first pass, so the next pass
                    ' takes the Else branch and leaves the loop.
                    Iterator = iter + 1
                Else
                    If OverTurning_M_reserve > temp_dp Then

                        ' Otherwise, if 9/16 of Mr exceeds yp, fx is adjusted the same way from yp
                        ' over that reserve. For example, Mr 16 and yp 6 give MAX(0.7, 0.667) -
                        ' 0.4 = 0.3.
                        OverTurningUF1 = MAX(0.7, temp_dp / OverTurning_M_reserve)
                        fx = OverTurningUF1 - 0.4

                        Iterator = iter + 1
                    Else

                        ' When neither adjustment applies, the loop ends after this pass.
                        Exit Do

                    End If


                End If
            Else

                Exit Do

            End If

            iter = iter + 1
        Loop

    End Sub


    '******************END OF CODELESS COPIES OF CALC FUNCTIONS********************

End Module
