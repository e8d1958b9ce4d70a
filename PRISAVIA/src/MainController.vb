' Holds the main calculation steps shared by the design codes. Analyse hands the whole run to the
' controller for the project's design code. calcLoads builds the construction-stage loads, ElasPro
' builds the uncracked and cracked second moments of area, and MinimumMesh picks the smallest mesh
' or bar that meets the cover and fire rules. All of them read and write shared module-level
' records (lLoad, Slab, Deck, Bar, Mesh, CS, NS, Fire, ufs) rather than return values. outputReset
' zeroes those records so that one run does not carry results into the next.
Imports MB.Tools

Public Module MainController


    ''' <summary>
    ''' Main analysis routine for the program
    ''' </summary>
    Sub Analyse(ByRef FAIL As Boolean, ByRef anCode As String)
        ' Only one code's controller runs. A design code other than these three leaves FAIL and
        ' anCode exactly as the caller passed them.
        If curProject.icode = design_code.BS5950 Then
            BS5950Controller.Analyse_BS(FAIL, anCode)
        ElseIf curProject.icode = design_code.EC3_EC4 Then
            EC3_EC4Controller.Analyse_EC(FAIL, anCode)
        ElseIf curProject.icode = design_code.ANZS Then
            ANZSController.Analyse_ANZS(FAIL, anCode)
        End If
    End Sub


    ''' <summary>
    ''' Sets the construction-stage loads in lLoad for one stage and returns the wet concrete volume
    ''' per square metre through Vcd. Stage 1 uses the wet density. Any other stage uses the dry
    ''' density.
    ''' </summary>
    Sub calcLoads(ByRef conStage As Single, ByRef Vcd As Single)
        Dim reinf As Double

        Dim Rho As Single, ac0 As Single, dc As Single
        Dim st As Single, tr As Single, hr As Single
        Dim vcdDeck As Single, vcdSlab As Single
        Dim acons As Single, Fence As Single
        Dim D_x As Single, tperE As Single

        If conStage = 1 Then
            Rho = Slab.rhoW
        Else
            Rho = Slab.rhoD
        End If

        '********************
        'If construction stage is during pouring - add load due to ponding
        If (conStage = 2 And curProject.icode = design_code.ANZS) _
            Or (conStage = 2 And curProject.icode = design_code.EC3_EC4) Then

            'Quicker and simpler approach toward Concrete- Ponding
            'That is our deck product has been designed for pre-ponding load.
            lLoad.dlc = lLoad.dlc * Slab.rhoD / Slab.rhoW
            ' For EC3_EC4 and ANZS at stage 2, the existing lLoad.dlc is only rescaled from wet to
            ' dry density and nothing else is recomputed. A stage 1 call must therefore have set
            ' dlc first. After outputReset, dlc is zero, so this branch would give zero.
            lLoad.dlcD = lLoad.dlc

            ' Screed load in kPa, taken from density and a depth in mm. For example, RhoS 2400 and
            ' hs 50 give 9.81*2400*50/1e6 = 1.177 kPa.
            lLoad.ssd = 9.81 * Slab.RhoS * Slab.hs / 1000 / 1000

        Else
            Call getReinfMass(reinf)

            'DL
            Dim cmfDL As Single = 0
            Dim cmfDL_BSCode As Single = 0
            'Check if the user have set a specific ConstructionLoad in the meta-data
            If (PrisaviaProject.HasMetaProperty("CMFConstructionLoadEC")) Then
                cmfDL = CSng(PrisaviaProject.GetMetaProperty("CMFConstructionLoadEC"))
            End If

            'Check if the user have set a specific ConstructionLoad in the meta-data for BS Code
            If (PrisaviaProject.HasMetaProperty("CMFConstructionLoadBS")) Then
                cmfDL_BSCode = CSng(PrisaviaProject.GetMetaProperty("CMFConstructionLoadBS"))
            End If

            ' For BS5950 the construction load is at least 1.5 and rises on short spans. SPAN 2
            ' gives 4.5/2 = 2.25, while SPAN 4 gives 1.125, so 1.5 is used. The other codes use a
            ' fixed 0.75.
            If (curProject.icode = design_code.BS5950) Then

                'LR
                lLoad.ilc = Math.Max(1.5, 4.5 / modGLB.SPAN)
            Else 'Eurocode and ANZS

                'LR
                lLoad.ilc = 0.75
            End If

            ' Only these two locales set ild; elsewhere the caller's lLoad_ild input stands.
            Select Case curProject.iLocale
                Case en_locale.L07_Australia
                    lLoad.ild = 5
                Case en_locale.L02_NewZealand
                    lLoad.ild = 0
            End Select

            'Overwrite with user-input construction load
            Dim inputcmfDL As Single = 0
            'Check if the user have set a specific ConstructionLoad in the meta-data
            If (PrisaviaProject.HasMetaProperty("CMFConstructionLoad")) Then
                inputcmfDL = CSng(PrisaviaProject.GetMetaProperty("CMFConstructionLoad"))
            End If

            'Overwrite with user set constructionDL
            If inputcmfDL <> 0 Then
                lLoad.ilc = inputcmfDL
            End If


            lLoad.dld = Deck.wt
            lLoad.ssd = 0

            ' This is half of (pitch - wcr + wtr). Multiplied by the rib height, it gives the
            ' concrete area of one rib per pitch. For example, st 300, wcr 100 and wtr 150 give
            ' 175 mm.
            st = (Deck.st - Deck.wcr + Deck.wtr) / 2
            hr = Deck.h
            ' Equivalent depth in metres of the concrete in the ribs. A positive deck_volume takes
            ' priority over the rib geometry. With the numbers above and a rib height of 60, this
            ' is 175*60/300/1000 = 0.035.
            If Deck.deck_volume > 0 Then acons = Deck.deck_volume / Deck.st / 1000 Else acons = st * Deck.h * 1 / Deck.st / 1000
            ' Vcd is the concrete volume per square metre of slab. Slab.h 130 with rib height 60
            ' and Vdove 0 gives Fence = 0.07, so Vcd = 0.105.
            Fence = (Slab.h - hr) / 1000 - Vdove
            Vcd = Fence + acons

            ' Continuing the example, Rho 2400 gives 9.81*2400*0.105/1000 = 2.472 kPa.
            lLoad.dlc = 9.81 * Rho * Vcd / 1000 'kPa

            'This is the standard equivalent distributed load " w est "
            lLoad.dlc_no_ponding_unfact = lLoad.dlc

            ' The super-ponding base is taken before any BS5950 ponding increment is added below.
            If conStage = 1 Then lLoad.dlc_SuperPonding = lLoad.dlc

            Slab.Vcd = Vcd

            'gross area of Slab per unit width of deck
            ac0 = (1000 / Deck.st)
            dc = Slab.h - Deck.h

            ' Gross concrete area in mm² per metre width. With the example numbers this is
            ' 175*60*3.333 + 1000*70 = 105000. MinimumMesh later uses this for the BS5950
            ' continuous-span cover area.
            Slab.AcGross = (st * Deck.h * ac0 + 1000 * (dc))

            'TR - total DL before ponding
            Dim range As Single
            ' These are cleared on every call so that codes and cases that skip the ponding check
            ' leave no stale values.
            lLoad.cdLnPcrit = 0
            lLoad.cdLPcrit = 0
            lLoad.dlcp = 0

            If curProject.icode = design_code.BS5950 Then
                ' The ponding check runs only for BS5950, and only when cdL is below cdLnP. It
                ' compares CS.def with the limit computed below. CS.def is whatever the latest
                ' deflection result holds; outputReset sets it to zero.
                If lLoad.cdL < lLoad.cdLnP Then

                    range = lLoad.cdLnP
                    Dim rangP As Single = lLoad.cdLAnP
                    ' The limit is the smaller of Leff*1000/cdLnP and the smaller of cdLAnP and a
                    ' tenth of the slab depth.
                    lLoad.cdLnPcrit = Math.Min((Deck.Leff * 1000 / range), (Math.Min(rangP, Slab.h / 10)))

                    If CS.def > lLoad.cdLnPcrit Or typeofdeck = typeofdeck_index.Deep_Deck Then

                        'FOR load due to ponding
                        D_x = CS.def / 1000
                        ' Ponding load from the deflection in mm. For example, CS.def 20 and Rho
                        ' 2400 give 9.81*2400*0.02/1.2/1000 = 0.392 kPa, which is added to dlc.
                        lLoad.dlcp = 9.81 * Rho * D_x / 1.2 / 1000

                        lLoad.dlc = lLoad.dlc + lLoad.dlcp

                        lLoad.cdLPcrit = (Math.Min((Deck.Leff * 1000 / lLoad.cdL), lLoad.cdLA))
                    End If
                End If
            End If
            'This is only for live load result view. NO WHERE ELSE
            If conStage = 1 Then
                ' dlcW keeps the stage 1 total, including any BS5950 ponding. The super-ponding
                ' term below uses CS.def for every design code.
                lLoad.dlcW = lLoad.dlc

                tperE = CS.def / 1000
                lLoad.dlcp_SuperPonding = 9.81 * Rho * tperE / 1.2 / 1000

                lLoad.dlc_SuperPonding = lLoad.dlc_SuperPonding + lLoad.dlcp_SuperPonding

            Else
                ' Non-first stages store the dry total in dlcD and set the screed load by the same
                ' formula as the EC3_EC4 and ANZS stage 2 path.
                lLoad.dlcD = lLoad.dlc
                lLoad.ssd = 9.81 * Slab.RhoS * Slab.hs / 1000 / 1000
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the uncracked (Ixu) and cracked (Ixc) second moments per metre width. It works on
    ''' one rib pitch, transforms the concrete by the modular ratio alpha and scales back by
    ''' 1000/st. I_type chooses alpha: 1 takes a load-weighted or stored value, 2 a short-term value
    ''' and any other value a long-term one, each per design code.
    ''' </summary>
    Sub ElasPro(ByRef Ixu As Single, ByRef Ixc As Single, ByRef I_type As Single)
        Dim st As Single, wcr As Single, wtr As Single, t As Single
        Dim hr As Single, hs As Single, As_Renamed As Single, ds As Single, Ix As Single
        Dim alpha As Single, dp As Single, dpa As Single, dpb As Single
        Dim Ix1 As Single, A1 As Single, ysa As Single, coefa As Single
        Dim coefb As Single, coefc As Single, sum_coef As Single
        Dim Ixc1 As Single, Ixc2 As Single, Ixc3 As Single, Ixc4 As Single
        Dim Am As Single, m As Single, n1 As Single, n3 As Single, n4 As Single
        Dim X As Single, YY As Single, B As Single, C_Renamed As Single
        Dim Terms As Single, eqn As Single, derivative As Single
        Dim X_prev As Single

        'continues from frmelas 2 form
        st = Deck.st : wcr = Deck.wcr : wtr = Deck.wtr : t = Deck.t : hr = Deck.h
        ' The deck inertia and, further down, the deck area A1 are changed from per-metre to
        ' per-pitch values, so that all terms share the pitch basis until the final *1000/st.
        hs = Slab.h : As_Renamed = Bar.A : ds = st : Ix = Deck.Ix * st / 1000
        ' Modular ratio for deck =Em/Ecm
        Dim n As Double = Deck.Em / Slab.Ecm
        Dim totalLoad As Double = lLoad.ilo + lLoad.ilp + lLoad.scs + lLoad.sfi
        Dim alpha_cal As Double = 0 'the calculated alpha value without ratio of (alpha_1/ alpha_0)
        Dim m_long As Double = 0

        If Slab.type = 0 Then
            m_long = Deck.Em * 4.279 / Slab.Ecm
        Else
            m_long = Deck.Em * (1 + 3.278 * ((Slab.rhoD / 2200) ^ 2)) / Slab.Ecm
        End If

        ' In the I_type 1 path, BS5950 always takes the stored Slab.alpha.
        If I_type = 1 Then
            Select Case curProject.icode
                Case design_code.BS5950
                    alpha = Slab.alpha
                Case design_code.EC3_EC4
                    'Following line is for initial alpha value only for EC3_EC4 NO_NZBA version
                    If (curProject.version) = curVersion_index.cvNONE Then
                        ' The ratio is weighted by load, with ilo at the short-term ratio n and
                        ' the rest at m_long. For example, n 7, m_long 20, ilo 2 and other loads
                        ' totalling 3 give 0.4*7 + 20*0.6 = 14.8. A total load of zero makes the
                        ' Double result non-finite rather than raising an error.
                        alpha_cal = ((lLoad.ilo) / (totalLoad)) * (n) + (m_long * (lLoad.ilp + lLoad.scs + lLoad.sfi)) / (totalLoad)
                        alpha = alpha_cal
                        ' The stored value is written back so that later versions other than
                        ' cvNONE, and BS5950, read it.
                        Slab.alpha = alpha
                    Else
                        alpha = Slab.alpha
                    End If

                Case design_code.ANZS
                    If (curProject.version) = curVersion_index.cvNONE Then
                        alpha_cal = ((lLoad.ilo) / (totalLoad)) * (n) + (m_long * (lLoad.ilp + lLoad.scs + lLoad.sfi)) / (totalLoad)
                        alpha = alpha_cal
                        Slab.alpha = alpha
                    Else
                        alpha = Slab.alpha
                    End If
            End Select
        ElseIf I_type = 2 Then
            Select Case curProject.icode
                Case design_code.BS5950
                    If Slab.type = 0 Then alpha = 6 'Normal weight Slab - Calibration effect
                    If Slab.type <> 0 Then alpha = 10 'Lightweight Slab - Until an investigation is made
                Case design_code.EC3_EC4
                    alpha = n
                Case design_code.ANZS
                    alpha = n
            End Select
        Else
            Select Case curProject.icode
                Case design_code.BS5950
                    If Slab.type = 0 Then alpha = 15 'Normal weight Slab - Calibration effect
                    If Slab.type <> 0 Then alpha = 20 'Lightweight Slab - Until an investigation is made
                Case design_code.EC3_EC4
                    alpha = m_long

                Case design_code.ANZS
                    alpha = m_long
            End Select
        End If

        ' calcGeomData fills A1, dpa, dpb, dp and ysa. dpb is recomputed below, and ysa is
        ' replaced by Bar.yr in both branches.
        Call calcGeomData(A1, dpa, dpb, dp, ysa)

        ' For Deep_Deck, the deck area is scaled and the deck centroid is placed at a fixed depth
        ' from the top.
        If typeofdeck = typeofdeck_index.Deep_Deck Then
            coefc = 1333 * Deck.t / 1.21 / A1
            dp = hs - 105
            ysa = Bar.yr
        Else
            coefc = 1
            ysa = Bar.yr
        End If

        A1 = A1 * Deck.st / 1000 * coefc

        Dim z_deck As Single = hs - dp
        Dim z_slab As Single = hs - hr
        Dim z_Web As Single

        z_Web = Math.Abs((st - wtr - wcr) / 2)
        dpb = Math.Sqrt(z_Web ^ 2 + hr ^ 2)

        ' The transformed areas are, in order, the topping above the ribs, the rib top width and
        ' the sloping web parts, each divided by alpha.
        coefa = st * z_slab / alpha
        coefb = wtr * hr / alpha
        coefc = z_Web * hr / alpha
        sum_coef = coefa + coefb + coefc + A1 + As_Renamed

        ' Centroid height YY is measured from the slab soffit. For example, the topping acts at hs
        ' - z_slab/2, and the deck at z_deck = hs - dp.
        YY = (coefa * (hs - z_slab / 2) + coefb * hr / 2 + coefc * hr * 2 / 3 + As_Renamed * ysa + A1 * z_deck) / sum_coef

        ' C is the neutral-axis depth from the top surface.
        C_Renamed = hs - YY

        Ixc2 = (st * z_slab ^ 3 / 12 / alpha + wtr * hr ^ 3 / 12 / alpha + 2 * z_Web * hr ^ 3 / 36 / alpha)
        Ixc3 = (coefa * (C_Renamed - z_slab / 2) ^ 2 + coefb * (YY - hr / 2) ^ 2 + coefc * (YY - 2 / 3 * hr) ^ 2)

        Ixc4 = (Ix + A1 * (YY - z_deck) ^ 2 + As_Renamed * (YY - ysa) ^ 2)

        ' Ixu is the sum of the own inertias and the parallel-axis terms about YY, converted back
        ' to per metre.
        Ixu = (Ixc2 + Ixc3 + Ixc4) * 1000 / (st)

        'Determine NA in concrete
        Am = A1 + As_Renamed
        m = (A1 * (hs - z_deck) + As_Renamed * (hs - ysa))

        ' This is the positive root of (st/2α)C² + Am·C - m = 0. It assumes the cracked neutral
        ' axis lies in the topping above the ribs.
        C_Renamed = (-Am + Math.Sqrt(Am ^ 2 + 2 * st * m / alpha)) / (st / alpha)
        ' If the root is within the topping, Ixc is built from the compressed topping block plus
        ' the deck and bar terms, and the method returns early. A root below the topping falls
        ' through to the rib search.
        If C_Renamed > z_slab Then
        Else
            YY = hs - C_Renamed
            coefa = st * C_Renamed / alpha

            Ixc1 = st * C_Renamed ^ 3 / 12 / alpha
            Ixc2 = coefa * (C_Renamed / 2) ^ 2
            Ixc3 = Ix + A1 * (YY - z_deck) ^ 2 + As_Renamed * (YY - ysa) ^ 2

            Ixc = (Ixc1 + Ixc2 + Ixc3) * 1000 / (st)
            Exit Sub
        End If

        ' Once the neutral axis is in the ribs, X is stepped down from the rib top in 2 mm steps.
        ' At each step, the depth of the compressed zone's first moment is compared with X, and
        ' the search stops at the first sign change. The loop ends only when eqn is exactly zero
        ' or changes sign.
        Terms = 2
        X = z_slab
        derivative = 0
        Do
            B = X - z_slab
            z_Web = B / hr * (st - wcr - wtr) / 2
            dpb = st - wcr - 2 * z_Web
            coefa = (st - dpb) * z_slab / alpha
            coefb = dpb * X / alpha
            coefc = z_Web * B / alpha
            sum_coef = coefa + coefb + coefc + As_Renamed + A1
            m = coefa * z_slab / 2 + coefb * (z_slab + B) / 2
            n3 = coefc * (z_slab + B / 3) + As_Renamed * (hs - ysa) + A1 * (hs - z_deck)
            eqn = (m + n3) / sum_coef - X

            If eqn = 0 Then
                C_Renamed = X
                Exit Do
            End If
            ' derivative holds the previous eqn value. A matching sign keeps the search going.
            If derivative = 0 Or Math.Sign(eqn) = Math.Sign(derivative) Then
                derivative = eqn
                X_prev = X
                X = X + Terms
            Else
                Exit Do
            End If
        Loop
        If eqn <> 0 Then
            ' The root is found by linear interpolation between the last two steps. For example,
            ' X_prev 40 with 1.2 and X 42 with -0.8 give 40 + 1.2/2.0*2 = 41.2.
            C_Renamed = X_prev + derivative / (Math.Abs(eqn) + Math.Abs(derivative)) * Terms
        End If

        ' The geometry is recomputed at the final C so that the inertia uses the web widths at
        ' that depth.
        YY = hs - C_Renamed
        B = C_Renamed - z_slab
        z_Web = B / hr * (st - wcr - wtr) / 2
        dpb = st - wcr - 2 * z_Web

        coefa = (st - dpb) * z_slab / alpha
        coefb = dpb * C_Renamed / alpha
        coefc = z_Web * B / alpha
        n1 = (st - dpb) * z_slab ^ 3 / 12 / alpha + dpb * C_Renamed ^ 3 / 12 / alpha _
        + 2 * z_Web * B ^ 3 / 36 / alpha

        n3 = coefa * (C_Renamed - z_slab / 2) ^ 2 + coefb * (C_Renamed / 2) ^ 2 _
        + coefc * (2 * B / 3) ^ 2
        n4 = (Ix + A1 * (YY - z_deck) ^ 2 + As_Renamed * (YY - ysa) ^ 2)
        Ixc = (n1 + n3 + n4) * 1000 / st
    End Sub

    ''' <summary>
    ''' Selects the calculated mesh, and when asked the calculated bar, writing them to Mesh and
    ''' Bar. Cover1 and Cover2 are minimum areas in mm² per metre that depend on the depth above the
    ''' ribs. FAIL reports the fire result; ErrMsg is left unchanged.
    ''' </summary>
    Sub MinimumMesh(ByRef FAIL As Boolean, ByRef ErrMsg As String)

        Dim Cover1 As Single, Cover2 As Single
        Dim cross_area_per_m_width_of_slab_on_reinforcement As Single
        Dim cross_area_per_m_width_of_slab_on_reinforcement_E As Single


        Mesh.CalculatedMesh = ""
        Bar.CalculatedBar = ""
        Mesh.limitCover = 0

        If curProject.icode = design_code.BS5950 Then

            ' Cover1 is 2 × (Slab.h - Deck.h), or zero when both NUMALL and NUMALR are zero. A 70
            ' mm topping gives 140.
            If NUMALL = 0 And NUMALR = 0 Then
                Cover1 = 0
            Else
                Cover1 = 200 * (Slab.h - Deck.h) / 100 '200 mm or thickness of slab - thickness of deck in cm
            End If

            If SpanType = spanType_index.stSINGLE Then
                Cover2 = 100 * (Slab.h - Deck.h) / 100 '100 mm or thickness of slab - thickness of deck in cm
            Else
                ' Continuous spans use 0.1% of the gross concrete area from calcLoads. AcGross
                ' 105000 gives 105.
                Cover2 = 0.1 * Slab.AcGross / 100 '10 % of area of concrete slab in m2
            End If

        Else
            Cover1 = 0
            ' For the other codes, Cover2 is 2 × the topping depth when Deck.Prop is 0, otherwise
            ' 4 ×.
            If Deck.Prop = 0 Then
                'FOR Eurocode whilst transerverse mesh is be stressed must have a min cov = cu
                Cover2 = 200 * (Slab.h - Deck.h) / 100 '200 mm
            Else
                Cover2 = 400 * (Slab.h - Deck.h) / 100
            End If
        End If


        ' When the fire method applies, the mesh must also satisfy the fire check. No minimum bar
        ' is calculated in this branch.
        If (curProject.icode = design_code.BS5950 And Fire.Meth = 2) _
            Or (curProject.icode = design_code.EC3_EC4 And Fire.FireEuroMeth = en_FireEuroMeth.UK_NCCI_Method) _
            Or (curProject.icode = design_code.ANZS And Fire.FireEuroMeth = en_FireEuroMeth.UK_NCCI_Method) Then
            Dim Bar_in_composite_slab_A As Single
            Dim FAIL_bar As Boolean
            Dim bbb As Single

            'FIRE limiting cover
            Bar_in_composite_slab_A = 0
            FAIL_bar = False
            If UserselectedCalulateMinMesh = True Then
                Bar_in_composite_slab_A = MinMeshUsingSimpleMethod(FAIL)

                FAIL_bar = FAIL
                ' The mesh is chosen for the largest of the two cover areas and the fire-passing
                ' mesh area. This overwrites the Mesh.Type left by the trial loop.
                cross_area_per_m_width_of_slab_on_reinforcement_E = Math.Max(Math.Max(Cover1, Cover2), Bar_in_composite_slab_A)
                Mesh.Type = selectMesh(cross_area_per_m_width_of_slab_on_reinforcement_E)
                Mesh.CalculatedMesh = Mesh.Type
            End If

        Else

            If UserselectedCalulateMinMesh = True Then
                cross_area_per_m_width_of_slab_on_reinforcement = MAX(Cover1, Cover2)
                Mesh.Type = selectMesh(cross_area_per_m_width_of_slab_on_reinforcement)
                Mesh.CalculatedMesh = Mesh.Type
            End If

            Dim FAIL_bar As Boolean
            FAIL_bar = False

            'only calculate if the user selects the option Calulate Min Bar option. 
            If UserselectedCalulateMinBar = True Then
                ' MinimumBar sets Bar.dia, Bar.A, Bar.Apm and Bar.CalculatedBar, and passes back
                ' the fire result.
                MinimumBar(FAIL)
                FAIL_bar = FAIL

                ' For a 30-unit fire period the calculated bar is cleared to none.
                If Fire.prd = 30 Then
                    Bar.CalculatedBar = ""
                    Bar.A = 0
                    Bar.dia = 0
                End If
            End If
        End If

    End Sub

    Sub MinimumBar(ByRef FAIL As Boolean)

        Dim BarFromFire As Single
        Dim FAIL_fire As Boolean
        Dim FireErrMsg As String

        FAIL_fire = False
        BarFromFire = MinBarfromFire(FAIL_fire)

        FAIL = FAIL_fire
    End Sub

    ''' <summary>
    ''' Tries meshes from smallest to largest and returns the area of the first that passes both the
    ''' fire check and chkCoverSMD. If none passes, the last one, 2xA393 at 786 mm², is returned
    ''' with FAIL True. Mesh.Type, Mesh.A and the mesh diameter are left at the last trial.
    ''' </summary>
    Function MinMeshUsingSimpleMethod(ByRef FAIL As Boolean) As Single
        Dim i As Short
        Dim FibreAppliedMoment As Single
        Dim FibreMomentcapacity As Single
        Dim mesharray(0 To 7) As String
        mesharray(0) = "A142"
        mesharray(1) = "A193"
        mesharray(2) = "A252"
        mesharray(3) = "A393"
        mesharray(4) = "2xA142"
        mesharray(5) = "2xA193"
        mesharray(6) = "2xA252"
        mesharray(7) = "2xA393"

        For i = 0 To 7
            Mesh.Type = Trim(mesharray(i))

            ' The area is read from the name. "A142" has length 4, so the characters from 2 give
            ' 142. "2xA193" gives the 3 characters from 4, 193, doubled to 386.
            If Len(Mesh.Type) <= 4 Then
                Mesh.A = Val(Mid(Mesh.Type, 2, 3)) 'mesh area = cross area in mm2 of reinforcement per metre width
            Else
                Mesh.A = Val(Mid(Mesh.Type, 4, 3)) * 2
            End If

            getMeshdia()

            Select Case curProject.icode
                Case design_code.BS5950
                    chkFire_BS(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity)
                Case design_code.ANZS
                    ANZSDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity, rslt_pim.slab_res6_fire)
                Case design_code.EC3_EC4
                    ECDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity, rslt_pim.slab_res6_fire)
            End Select

            ' Failure is decided by the fire unity factor, whatever FAIL the check set. ufs.Fire
            ' is then zeroed so that it cannot affect the next trial.
            If ufs.Fire > 1 Then
                FAIL = True
            Else
                FAIL = False
            End If

            ufs.Fire = 0

            Dim coverFAIL As Boolean

            chkCoverSMD(coverFAIL)

            ' A cover failure rejects the mesh even when fire passes.
            If coverFAIL = True Then FAIL = True

            If FAIL = False Then
                Exit For
            End If
        Next i


        Return Mesh.A
    End Function

    ''' <summary>
    ''' Tries bar diameters from smallest to largest and keeps the first that passes the fire check.
    ''' It returns the bar area per metre width and sets Bar.dia, Bar.A, Bar.Apm and
    ''' Bar.CalculatedBar. If none passes, 32 is kept and FAIL stays True.
    ''' </summary>
    Function MinBarfromFire(ByRef FAIL As Boolean) As Single

        'Function to return the minimum Bar to satisfy Fire

        Dim singlebarselected As Boolean = False
        singlebarselected = False

        ' Only fibre reinforcement may start at diameter 0, meaning no bar. Other types start at
        ' 6.
        If Slab.reinfType = reinforcement_type.rtFibre Then
            singlebarselected = True
        End If

        Dim FirstBar_index As Integer = -1

        If singlebarselected = True Then
            FirstBar_index = 0 'From beginning of the List
        Else
            FirstBar_index = 1
        End If

        Dim FibreAppliedMoment As Single
        Dim FibreMomentcapacity As Single

        Dim j As Short
        Dim barArray(0 To 8) As Short
        barArray(0) = 0
        barArray(1) = 6
        barArray(2) = 8
        barArray(3) = 10
        barArray(4) = 12
        barArray(5) = 16
        barArray(6) = 20
        barArray(7) = 25
        barArray(8) = 32

        Dim MaxiArray As Short = barArray.Length 'Number of array elements

        For j = FirstBar_index To MaxiArray - 1
            Bar.dia = barArray(j)

            Select Case curProject.icode
                Case design_code.BS5950
                    chkFire_BS(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity)
                Case design_code.EC3_EC4
                    ' the unity equation for fire design is FibreAppliedMoment / FibreMomentcapacity
                    ECDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity, rslt_pim.slab_res6_fire)
                Case design_code.ANZS
                    ' the unity equation for fire design is FibreAppliedMoment / FibreMomentcapacity
                    ANZSDesignChecks.chkEuroFire(FAIL, FIL1, FIL2, FibreAppliedMoment, FibreMomentcapacity, rslt_pim.slab_res6_fire)

            End Select


            'FAIL is set to true in the chkFire_BS is unitybeam >1
            If ufs.Fire > 1 Then
                FAIL = True
            Else
                FAIL = False
            End If

            ' Cleared after each trial so that the next diameter's check starts from zero.
            ufs.Fire = 0
            If FAIL = False Then Exit For
        Next

        Dim BarFromFire As Single
        ' One bar per rib pitch. For example, a diameter of 10 gives 78.54 mm², and with Deck.st
        ' 300 that is 78.54*1000/300 = 261.8 mm² per metre.
        BarFromFire = 3.1415926 * Bar.dia ^ 2 / 4
        Bar.A = BarFromFire

        BarFromFire = Bar.A * 1000 / Deck.st
        Bar.Apm = BarFromFire

        MinBarfromFire = BarFromFire

        ' The Single diameter is converted to text, so 10 is stored as "10".
        Bar.CalculatedBar = Bar.dia

    End Function

    ''' <summary>
    ''' Resets the shared error code, message and source to their empty state.
    ''' </summary>
    Sub ClearError()
        lError_Code = 0
        lError_Message = ""
        lError_Source = ""
    End Sub


    ''' <summary>
    ''' Zeroes the shared result fields so that a repeated analysis starts clean. Clearing CS.def
    ''' makes the ponding terms in calcLoads zero until a deflection is computed again.
    ''' </summary>
    Sub outputReset()
        'control moments and shears
        'reset variables for multiple runs on analysis
        ufs.aa = 0
        ufs.bb = 0
        ufs.cc = 0
        ufs.dd = 0
        ufs.ee = 0
        ufs.ee1 = 0
        ufs.ee2 = 0
        Deck.Leff = 0
        lLoad.dld = 0
        lLoad.dlcW = 0
        CS.def = 0
        CS.def1 = 0
        CS.Vr = 0
        CS.Va = 0
        CS.Pw = 0
        CS.Map = 0
        CS.MrP = 0
        ufs.aaP = 0
        CS.Man = 0
        CS.MrN = 0
        CS.VaW = 0
        CS.ManW = 0
        ufs.aaN = 0
        lLoad.dlcD = 0
        ufs.ff = 0
        ufs.gg = 0
        ufs.hh = 0
        ufs.pp = 0
        ufs.ii = 0
        ufs.jj = 0
        ufs.kk = 0
        ufs.ll = 0
        ufs.mm = 0
        Slab.Leff = 0
        NS.Lv = 0
        NS.Vas = 0
        Deck.dd = 0
        NS.V_deck = 0
        NS.V_bar = 0
        NS.V_stud = 0
        NS.VS = 0
        NS.Va = 0
        NS.Vr = 0
        Punch.shearA = 0
        Punch.punchVMax = 0
        Punch.punchVdes = 0
        NS.Map = 0
        Deck.dc = 0
        Deck.Fdeck = 0
        Deck.Fbar = 0
        Deck.ds_M = 0
        Deck.z = 0
        Deck.Fcon = 0
        NS.MrP = 0
        Slab.Ixu = 0
        Slab.Ixc = 0
        NS.def = 0
        NS.defA = 0
        Fire.Leff = 0
        Fire.SLW = 0
        Fire.FIL2 = 0
        Fire.Ma = 0
        Fire.MposMax = 0
        Fire.Msag = 0
        Fire.Mhog = 0
        Fire.Mr = 0
        Out_fibre = False
        Deck.Ix_dyn = 0
        NS.defD = 0
        Punch.failLoad = ""
        Punch.ds = 0
        Punch.W_total = 0
        Punch.loadType = 0
        CS.pdist = 0
        Mesh.limitCover = 0
        Mesh.CalculatedMesh = ""
        Bar.CalculatedBar = ""
        Slab.Ix_mean = 0
        Slab.Vcd = 0
        lLoad.reinft = 0
        lLoad.ssd = 0
        Fire.FIL1 = 0
        Fire.ilo = 0
        Fire.ilp = 0
        Punch.VS = 0
        Deck.clearSpan = 0
        Deck.db = 0
        Deck.ds_V = 0
        Deck.Ix_Long = 0
        Deck.Ix_mean = 0
        Slab.clearSpan = 0
        Fire.clearSpan = 0
        Fire.upLift = 0
        Stud.pa1 = 0
        Stud.pa2 = 0
        Stud.pa = 0
        ' Because dlc is zeroed here, the EC3_EC4 and ANZS stage 2 path in calcLoads needs a stage
        ' 1 calcLoads call after this reset.
        lLoad.dlc = 0
        ufs.Fire = 0
        Out_fibre = False
        OutputBendingDeflectionTable = False
        NS.udlT = 0
        NS.M_bar = 0
        NS.vc = 0
        NS.v = 0
        NS.VRc = 0
        NS.VRp = 0
        NS.tauRD = 0
        NS.kv = 0
        NS.eta = 0
        NS.defP = 0
        NS.defpr = 0
        NS.Vpr = 0
        NS.pv_Renamed = 0
        NS.Man = 0
        NS.Av = 0
        NS.MposMax = 0
        NS.DiposMax = 0
        NS.DAposMax = 0
        NS.DDposMax = 0
        CS.udlT = 0
        CS.Vrv = 0
        CS.Vrb = 0
        CS.defP = 0
        CS.Vpr = 0
        CS.pv_Renamed = 0
        CS.pb = 0
        CS.MaPn = 0
        CS.RLM = 0
        CS.RLP = 0
        CS.VaM = 0
        CS.xmP = 0
        CS.RcUP = 0
        CS.VaMMaxOverallShear = 0
        Deck.class_Renamed = 0
        Deck.bR = 0
        Deck.rho = 0
        lLoad.dlcp = 0
        lLoad.cdLnPcrit = 0
        lLoad.cdLPcrit = 0
        lLoad.dlc_SuperPonding = 0
        Fire.FibreSpan = 0
        FibreMaxSupMom = 0
        Max_mom = 0
        Fire.UF2 = 0
        FibreMaxSpanLoc = 0
        FibreMaxSpanMom = 0
        Min_mom = 0
        Fire.UF1 = 0
        CS.def1 = 0
        'variables not initialised
        FibreForceinSteelDeck = 0
        FibreAppliedShear = 0
        FibreShearBondCapacity = 0
        FibreBondUnityFactor = 0
    End Sub

End Module
