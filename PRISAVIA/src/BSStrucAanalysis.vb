''' <summary>
''' Computes forces and deflections for a composite deck slab in two phases, using the partial
''' factors held in UKpsf. The construction-stage path (calcCSForces_BS) finds the effective span
''' from support and prop geometry and factors the wet loads. It then uses unequal two-span
''' formulas, an iterated double-equal-span model or moment and shear coefficients, writes the
''' results into CS and redistributes moments. The composite-stage path (calcNSForces_BS)
''' superimposes a full-span UDL and any line or patch loads with trapezoidal-load moment, shear and
''' deflection routines sampled at nPoints positions, then picks the peaks. All results go into
''' shared state (CS, NS, Deck, Slab, Fire, double_equal), so lLoad and the stiffness properties
''' must be filled before these routines run.
''' </summary>
Public Module BSStrucAanalysis

    ''' <summary>
    ''' Returns the prop reaction CS_Vpr and prop deflection CS_defP by prop count. With one prop,
    ''' defP is zero and Vpr is 1.1 × total wet load × L when three or more spans are superimposed,
    ''' otherwise 1.25 ×. With two props, defP passes defC through and Vpr uses 1.1. Any other value
    ''' gives zero for both. Example: loads 2.0 + 0.5 + 1.0 = 3.5, L = 3, nospans = 2, deck_prop = 1
    ''' gives Vpr = 1.25 × 3.5 × 3 = 13.125.
    ''' </summary>
    Public Sub getPropForces(ByVal nospans As Integer, ByVal beam_span As Single, ByVal lLoad_dlc As Single, lLoad_reinft As Single, lLoad_dld As Single,
                             ByVal deck_prop As Integer, ByVal defC As Single, ByRef CS_defP As Single, ByRef CS_Vpr As Single)

        Dim L As Single = beam_span

        If deck_prop = 1 Then
            CS_defP = 0
            If nospans >= 3 Then
                CS_Vpr = 1.1 * (lLoad_dlc + lLoad_reinft + lLoad_dld) * L
            Else
                CS_Vpr = 1.25 * (lLoad_dlc + lLoad_reinft + lLoad_dld) * L
            End If
        ElseIf deck_prop = 2 Then
            CS_defP = defC
            CS_Vpr = 1.1 * (lLoad_dlc + lLoad_reinft + lLoad_dld) * L
        Else '-- no propping
            CS_defP = 0
            CS_Vpr = 0
        End If
    End Sub

    ''' <summary>
    ''' Construction-stage analysis: returns nothing and writes every result into CS, plus Deck.Leff
    ''' and Deck.clearSpan. calcDoubleEqual_BS can call back into this Sub, so anything added here
    ''' can run twice for a double equal span with IEMflag set.
    ''' </summary>
    Public Sub calcCSForces_BS()

        Dim newIa, newIb, newRA, newV, newVaM, wsc, newRcUP As Single
        Dim speakSag, dsterm, speakHog, s2term As Single
        Dim newMb, newMa, SD, SW As Single
        Dim mhc, momhc, momsc As Single
        Dim n_superIMposedSpans, overHg, wc, Lae As Single
        Dim propDefP, propVpr As Single

        ' Clear span of one bay. With no props the support width (mm) is removed once. With props
        ' the span is split into Prop + 1 bays, and half the support width plus half the prop
        ' width is removed. Example: SPAN = 6, Prop = 1, SupWidth = propWidth = 100 gives wc = 3 −
        ' 0.1 = 2.9.
        If (Deck.Prop) = 0 Then
            wc = SPAN - (SupWidth) / 1000
        Else
            wc = (SPAN) / (Deck.Prop + 1) - (SupWidth + propWidth) / 2 / 1000
        End If

        ' Effective span adds a bearing allowance (bearingW for deep deck, deck depth h otherwise)
        ' to the clear span but never exceeds the bay length; with h = 60 the example above gives
        ' min(3, 2.96) = 2.96.
        If (typeofdeck = typeofdeck_index.Deep_Deck) Then
            overHg = Math.Min((SPAN) / (Deck.Prop + 1), wc + Deck.bearingW / 1000)
        Else
            overHg = Math.Min((SPAN) / (Deck.Prop + 1), wc + Deck.h / 1000)
        End If

        ' calcUnequalSpans_BS and RedistributeBM_for_BMcheck read Deck.Leff, so it must be set
        ' before the branches below.
        Deck.Leff = overHg
        Deck.clearSpan = wc
        With CS

            Lae = Deck.Leff
            ' Product of bay count and SpanType; its value chooses the coefficient set below
            ' (three or more, exactly two, otherwise single).
            n_superIMposedSpans = (Deck.Prop + 1) * SpanType 'No of spans superimposed

            'Get UDL (factored)
            GetFactoredLoad_UDL(newMb, newMa, SD, SW)
            ' GetFactoredLoad_UDL fills its outputs by position: newMb receives factored dld,
            ' newMa factored dlc, SD factored ilc and SW factored reinforcement, so these local
            ' names do not describe their contents.
            .udlT = newMb + newMa + SD + SW

            ' Unequal two-span case. The heavier pattern carries dead load plus all of SD, the
            ' lighter one dead load plus a third of SD.
            If (SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01) Then
                Dim max_span_srea_inclSW As Single = SD + newMa + newMb
                Dim min_span_srea_inclSW As Single = SD / 3 + newMa + newMb

                ' Wrapping newMb in parentheses passes a copy, so the callee cannot change it; it
                ' becomes w2s. Outputs map by position: Msag→mhc, Mhog→momhc, MaPn→momsc,
                ' defC_max→newIa, Ras→newRA, Rah→newV, Rbh→newIb, VaM→newVaM, xc_max→wsc.
                calcUnequalSpans_BS(max_span_srea_inclSW, min_span_srea_inclSW,
                                        (newMb), mhc, momhc, momsc, newIa, newIb, newRA, newV, newVaM, wsc, newRcUP)

                ' These are already moments, shears and deflections, so unlike the coefficient
                ' branch they are not multiplied by Lae.
                .Map = mhc
                .MaPn = momsc
                .Man = momhc
                .Va = newV

                .def = newIa
                .RLM = newRA
                .RLP = newIb

                .VaM = Math.Abs(newVaM)
                .xmP = wsc
                .RcUP = newRcUP

                ' In this branch prop forces are zeroed and no moment redistribution runs.
                .defP = 0
                .Vpr = 0

            Else

                ' Each set gives moment coefficients (later × Lae²) and a shear coefficient (later
                ' × Lae), weighting the factored load parts separately; newIa is a deflection
                ' coefficient on the unfactored dlc + dld + reinft.
                If n_superIMposedSpans >= 3 Then

                    mhc = 0.08 * newMb + 0.094 * (newMa + SW + SD)
                    momsc = 0.08 * newMb + 0.073 * (newMa + SW) + 0.261 * SD / 3
                    momhc = 0.1 * newMb + 0.117 * (newMa + SW) + 0.25 * SD / 3
                    newV = 1.1 * newMb + 1.2 * (newMa + SW) + 2.5 * SD / 3
                    newIa = 0.0069 * (lLoad.dlc + lLoad.dld + lLoad.reinft)

                ElseIf n_superIMposedSpans = 2 Then
                    mhc = 0.07 * newMb + 0.096 * (newMa + SW + SD)
                    momsc = 0.07 * newMb + 0.07 * (newMa + SW) + 0.262 * SD / 3
                    momhc = 0.125 * newMb + 0.125 * (newMa + SW) + 0.25 * SD / 3
                    newV = 1.25 * newMb + 1.25 * (newMa + SW) + 2.5 * SD / 3
                    newIa = 0.0054 * (lLoad.dlc + lLoad.dld + lLoad.reinft)

                    ' With IEMflag the double-equal-span model computes and writes the CS forces
                    ' itself; newMb, newMa and SD arrive there as its dld, dlc and ilc parameters.
                    If AnOptions.IEMflag Then
                        calcDoubleEqual_BS(Lae, newMb, newMa, SD)
                    End If
                Else

                    ' Single span longer than 3: half of SD goes into the UDL and the other half
                    ' adds a term that shrinks with span. Example Lae = 4, SD = 3: dsterm = 1.5 ×
                    ' 1.5 / 2 / 4 × (1 − 0.375) ≈ 0.176 and s2term = 1.5 × 1.5 / 4 ≈ 0.563.
                    If Lae > 3 Then
                        speakSag = 0.125 * (newMb + newMa + SW + SD / 2)
                        dsterm = 1.5 * (SD / 2) / 2 / Lae * (1 - 1.5 / Lae)
                        speakHog = 0.5 * (newMb + newMa + SW + SD / 2)
                        s2term = 1.5 * (SD / 2) / Lae
                        mhc = speakSag + dsterm
                        momhc = 0
                        newV = speakHog + s2term
                    Else
                        mhc = 0.125 * (newMb + newMa + SW + SD)
                        momhc = 0
                        newV = 0.5 * (newMb + newMa + SW + SD)
                    End If

                    newIa = 0.013020833333333334 * (lLoad.dlc + lLoad.dld + lLoad.reinft) 'This is (5/384)
                End If

                ' Runs after calcDoubleEqual_BS, so the defP and Vpr that Sub wrote are replaced
                ' here; newIa is passed as the two-prop deflection.
                getPropForces(n_superIMposedSpans, Lae, lLoad.dlc, lLoad.reinft, lLoad.dld, (Deck.Prop), newIa, propDefP, propVpr)
                .defP = propDefP
                .Vpr = propVpr

                ' The unequal-span test repeats the outer condition and is always false inside
                ' this Else, so only the double-equal case with IEMflag skips the assignments, its
                ' forces having been stored already.
                If n_superIMposedSpans = 2 And Not (SpanType = spanType_index.stDOUBLEorCONTINUOUS And Math.Abs(SPAN1 - SPAN2) > 0.01) And AnOptions.IEMflag Then
                    ' forces already set by the double equal span analysis
                Else
                    ' Coefficients become forces: moments × Lae², shear × Lae. Deflection is
                    ' coefficient × Lae × (Lae × 1000)³ / (Em × Ix), the w·L⁴ form with the cubed
                    ' length in mm.
                    .Map = mhc * Lae ^ 2 * 1
                    .MaPn = momsc * Lae ^ 2 * 1
                    .Man = momhc * Lae ^ 2 * 1
                    .Va = newV * Lae * 1
                    .def = newIa * Lae * (Lae * 1000) ^ 3 / (Deck.Em) / (Deck.Ix)
                    ' newVaM is set only by calcUnequalSpans_BS, so on this path it keeps its
                    ' initial zero.
                    .VaM = newVaM
                End If

                ' Reads the CS.MaPn, CS.Man and CS.Va just written, so it must stay after those
                ' assignments.
                RedistributeBM_for_BMcheck()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Moment and shear on a simple span of length L under a load that starts at xa with intensity
    ''' wa and rises linearly to wb at L. Values are sampled at the global nPoints, not at np, and
    ''' scaled by 1000/beb (moment) and 1000/ber (shear and reactions). The area under the shear
    ''' diagram up to its first zero crossing is added to NS.Av.
    ''' </summary>
    Public Sub calcMV_Trap_BS(ByRef Ma As Single, ByRef Mb As Single, ByRef Ra As Single, ByRef Rb As Single,
                              ByRef xa As Single, ByRef xb As Single, ByRef wa As Single, ByRef wb As Single,
                              ByRef Position() As Single, ByRef tM() As Single, ByRef tV() As Single,
                              ByRef np As Single, ByRef beb As Single, ByRef ber As Single, ByRef L As Single)


        Dim xx As Single
        Dim i As Single
        Dim ii As Single
        Dim val_before_zero As Single
        Dim xnew As Single
        Dim sum_till_zero As Single
        Dim cross_zero As Single
        Dim msg = ""
        Dim wx As Single
        Dim spacing As Single

        ' ReDim discards earlier contents, so callers must fold tM and tV into their sums before
        ' the next call.
        ReDim tM(nPoints)
        ReDim tV(nPoints)
        ' Reaction at A by statics: the uniform part wa over L − xa, plus the triangular part (wb
        ' − wa), whose resultant lies a third of the loaded length from B. Example: wa = wb = 10,
        ' xa = 0, L = 4 gives Ra = 20 and Rb = 40 − 20 = 20.
        Ra = (wa / 2 / L * (L - xa) ^ 2 + (wb - wa) / 6 / L * (L - xa) ^ 2)
        Rb = (wa + wb) / 2 * (L - xa) - Ra

        spacing = (L) / (nPoints - 1)
        sum_till_zero = 0
        cross_zero = 0
        For i = 1 To nPoints
            xx = (spacing) * (i - 1)

            ' delta supplies Macaulay terms that vanish before xa, so one expression covers the
            ' whole span; the division by L − xa needs xa below L.
            tV(i) = Ra - wa * delta(xx, xa, 1) - (wb - wa) / 2 / (L - xa) * delta(xx, xa, 2) 'max if negative
            tM(i) = Ra * xx - wa / 2 * delta(xx, xa, 2) - (wb - wa) / 6 / (L - xa) * delta(xx, xa, 3) 'max if positive

            ' Widths are in mm (1000 by default), so a width of 1000 leaves values unchanged.
            tV(i) = tV(i) * 1000 / ber
            tM(i) = tM(i) * 1000 / beb

            ' Shear is integrated by trapezoids until its first sign change. Math.Sign gives zero
            ' its own sign, so an exact zero sample also starts the refinement.
            If i > 1 And cross_zero = 0 Then
                If Math.Sign(tV(i)) = Math.Sign(tV(i - 1)) Then
                    sum_till_zero = sum_till_zero + (tV(i) + tV(i - 1)) / 2 * (spacing)
                Else
                    ' The bracketing interval is split into 10 sub-steps, with trapezoids added
                    ' while the sign holds. At the crossing, the last value times half a sub-step
                    ' is added (the /20) and cross_zero stops further integration.
                    val_before_zero = tV(i - 1)
                    For ii = 1 To 10
                        xnew = (xx - spacing) + (spacing) / 10 * ii
                        wx = Ra - wa * delta(xnew, xa, 1) - (wb - wa) / 2 / (L - xa) * delta(xnew, xa, 2)
                        wx = (wx) * 1000 / ber
                        If Math.Sign(wx) = Math.Sign(val_before_zero) Then
                            sum_till_zero = sum_till_zero + (wx + val_before_zero) / 2 * (spacing) / 10
                            val_before_zero = wx
                        Else
                            wx = val_before_zero
                            sum_till_zero = sum_till_zero + (wx + val_before_zero) / 2 * (spacing) / 20
                            cross_zero = -1
                            Exit For

                        End If
                    Next
                End If
            End If
            msg = msg + CStr(tM(i)) + vbLf
        Next
        ' Reactions are scaled only after the loop, because the loop needs the unscaled Ra.
        Ra = (Ra) * 1000 / ber
        Rb = (Rb) * 1000 / ber

        ' NS.Av accumulates across calls; calcNSForces_BS zeroes it before the first load.
        NS.Av = NS.Av + sum_till_zero
    End Sub


    ''' <summary>
    ''' Composite-stage analysis. It fills position-indexed arrays: Msum (factored moment), Vsum
    ''' (shear), MsumF (fire moment), Defisum (imposed, "L"), DefAsum (superimposed dead, "S") and
    ''' DefDSum (dead plus part of imposed, "D"). Peak values go into NS, Fire, Slab and Deck. With
    ''' no line loads (NUMALL and NUMALR both zero), closed-form simple-span coefficients are used.
    ''' Otherwise every load is superimposed through calcMV_Trap_BS and calcY_Trap_BS.
    ''' </summary>
    Public Sub calcNSForces_BS(ByRef Msum() As Single, ByRef Vsum() As Single, ByRef Defisum() As Single, ByRef DefAsum() As Single)

        Dim rLeft, rRight As Single
        Dim maxVal, maxPos, maxDef As Single
        Dim kfac As Single
        Dim trapMa, trapMb, trapRa, trapRb As Single
        Dim f_dld, f_dlc, f_ilo, f_scs, f_sfi, f_ilp, f_ssd, f_reinf As Single
        Dim nEIx, nEIxd, nEIx21, nEIxd21, sig_h, ndEIxt As Single
        Dim beag, ssd, sdefi_open, smd, srd, LF6 As Single
        Dim sDAI, sd, hE, hD As Single
        Dim psWid, pdWid, wm, wk As Single
        Dim LF, LFop, LFs, m_ld_P_fact, Psd_P_fact, Psd_P_fact_cs3 As Single
        Dim CalcLat, udlT, nyp, sig_s, nt_acEIxt, counter As Single
        Dim np As Single = nPoints
        Dim LFF As Single = 1
        Dim overHg, clearSpan, Lae, sdefi, SLTOT As Single
        Dim con_stage As String
        Const Factor_of_safety_over_design = 0.8
        Dim tM(np) As Single
        Dim tV(np) As Single
        Dim tDef(np) As Single
        Dim Position(np) As Single
        ' Arrays run 0..np and are used from index 1; ReDim without Preserve hands the caller
        ' fresh zeroed arrays on every call.
        ReDim Msum(np)
        ReDim Vsum(np)
        ReDim Defisum(np)
        ReDim DefAsum(np)
        Dim DefDSum(np) As Single
        Dim MsumF(np) As Single
        With Slab
            ' Unlike the construction stage this uses the whole SPAN with no props; for non-deep
            ' decks the bearing allowance is h − yp.
            clearSpan = SPAN - (SupWidth) / 1000

            If (typeofdeck = typeofdeck_index.Deep_Deck) Then
                overHg = Math.Min(SPAN, clearSpan + Deck.bearingW / 1000)
            Else
                overHg = Math.Min(SPAN, clearSpan + (.h) / 1000 - (Deck.yp) / 1000)
            End If
            Slab.Leff = overHg

            Slab.clearSpan = clearSpan
            Lae = (.Leff)
            ' Fire split of imposed load: FIL1 is the Fire.Pro share of ilo times the fire factor,
            ' FIL2 is the rest of ilo plus ilp unfactored.
            FIL1 = UKpsf.Fire * Fire.Pro * lLoad.ilo
            FIL2 = (1 - (Fire.Pro)) * lLoad.ilo + lLoad.ilp
            FIL = FIL1 + FIL2


            ' Superimposed and dead total for fire, with ponding concrete scaled by rhoD/rhoW;
            ' SLTOT later sets the fire moment ratio for the UDL in UpdateForces_BS.
            sdefi = (lLoad.dld) + lLoad.dlc_SuperPonding * (.rhoD) / .rhoW + (lLoad.reinft) + lLoad.scs + lLoad.sfi + lLoad.ssd

            SLTOT = FIL + sdefi
            Fire.FIL1 = FIL1
            Fire.FIL2 = FIL2
            Fire.SLW = sdefi

        End With

        With NS


            For counter = 1 To np
                Msum(counter) = 0
                Vsum(counter) = 0
                MsumF(counter) = 0
                Defisum(counter) = 0
                DefAsum(counter) = 0
                DefDSum(counter) = 0
                ' np is taken from nPoints, so these positions match the spacing the trapezoid
                ' routines use internally.
                Position(counter) = (Lae) / (np - 1) * (counter - 1)
                .xi(counter) = Position(counter)
            Next
            ' Each calcMV_Trap_BS call adds to NS.Av, so it must start at zero here.
            .Av = 0


            'call out UDL (Factored)
            GetFactoredLoad_UDL_BS(en_load_combination.EC_lc1, f_dld, f_dlc, f_ilo, f_scs, f_sfi, f_ilp, f_ssd, f_reinf)


            ' udlT is the factored uniform total and is used only for the full-span UDL; line
            ' loads are factored separately by LFF.
            udlT = f_dld + f_dlc + f_reinf + f_ilo + f_ilp + f_scs + f_sfi + f_ssd

            .udlT = udlT

            ' ElasPro case 1 gives two stiffnesses averaged into nyp for short-term deflection
            ' (deep deck takes the second alone). Case 2 supplies sig_s for the D stage, and case
            ' 3 gives nt_acEIxt for the prop deflection.
            MainController.ElasPro(nEIx, nEIxd, 1)
            Slab.Ixu = nEIx
            Slab.Ixc = nEIxd
            If (typeofdeck = typeofdeck_index.Deep_Deck) Then
                nyp = nEIxd
            Else
                nyp = (nEIx + nEIxd) / 2
            End If
            Deck.Ix_mean = nyp
            Slab.Ix_mean = nyp
            MainController.ElasPro(nEIx21, nEIxd21, 2)
            sig_s = nEIxd21
            Deck.Ix_dyn = sig_s
            MainController.ElasPro(sig_h, ndEIxt, 3)
            If (typeofdeck = typeofdeck_index.Deep_Deck) Then
                nt_acEIxt = ndEIxt
            Else
                nt_acEIxt = (sig_h + ndEIxt) / 2 'Actual composite EIx (using actual concrete condition)
            End If
            Deck.Ix_Long = nt_acEIxt


            ' Only a tenth of imposed load enters the D-stage deflection, both in the closed form
            ' and for "L" line loads below.
            Dim driver_impact__on_repaint_defl As Single = 0.1
            If NUMALL = 0 And NUMALR = 0 Then
                ' Closed form: 0.125wL² sagging, no hogging, 0.5wL shear. The 5/384 coefficients
                ' on unfactored loads give stage L (imposed), S (superimposed dead) and D (dead +
                ' 0.1 imposed, with sig_s).
                LF = 0.125 * udlT
                LFop = 0
                LFs = 0.5 * udlT
                m_ld_P_fact = 0.013020833333333334 * (lLoad.ilo + lLoad.ilp)
                Psd_P_fact = 0.013020833333333334 * (lLoad.scs + lLoad.ssd + lLoad.sfi)
                Psd_P_fact_cs3 = 0.013020833333333334 * (driver_impact__on_repaint_defl * (lLoad.ilo + lLoad.ilp) + lLoad.dld + lLoad.dlc + lLoad.reinft + lLoad.sfi + lLoad.scs + lLoad.ssd)

                .Map = LF * Lae ^ 2 * 1
                .Man = LFop * Lae ^ 2 * 1
                .Va = LFs * Lae * 1
                .def = m_ld_P_fact * Lae * (Lae * 1000) ^ 3 / (Deck.Em) / nyp
                .defA = Psd_P_fact * Lae * (Lae * 1000) ^ 3 / (Deck.Em) / nyp
                .defD = Psd_P_fact_cs3 * Lae * (Lae * 1000) ^ 3 / (Deck.Em) / sig_s
            Else
                ' CalcLat picks the fire-moment factor in UpdateForces_BS: 1 for the UDL
                ' (SLTOT/udlT), otherwise 1/LFF.
                CalcLat = 1
                psWid = 1000 'default
                pdWid = 1000 'default
                wm = 0
                wk = Lae

                ' Full-span UDL as a trapezoid starting at 0 with equal end intensities; widths of
                ' 1000 mm mean no width scaling.
                calcMV_Trap_BS(trapMa, trapMb, trapRa, trapRb, wm, wk, udlT, udlT, Position, tM, tV, np, pdWid, psWid, Lae)

                UpdateForces_BS(CalcLat, kfac, SLTOT, udlT, LFF, np, Vsum, Msum, MsumF, tM, tV, rLeft, rRight, trapRa, trapRb)

                con_stage = "L"

                Dim live_load_for_defl_due_to_trap_loads As Single = lLoad.ilo + lLoad.ilp
                ' Deflections use unfactored loads; each stage is a separate calcY_Trap_BS call
                ' added to its own sum by con_stage.
                calcY_Trap_BS(trapMa, trapMb, wm, wk, live_load_for_defl_due_to_trap_loads, live_load_for_defl_due_to_trap_loads, Position, tDef, np, Lae, nyp, pdWid)

                updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)

                con_stage = "S"

                sdefi = lLoad.scs + lLoad.ssd + lLoad.sfi
                calcY_Trap_BS(trapMa, trapMb, wm, wk, sdefi, sdefi, Position, tDef, np, Lae, nyp, pdWid)

                updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)


                con_stage = "D"

                Dim def_Msc_sdefi As Single = driver_impact__on_repaint_defl * (lLoad.ilo + lLoad.ilp) + lLoad.dld + lLoad.dlc + lLoad.reinft + lLoad.sfi + lLoad.scs + lLoad.ssd
                calcY_Trap_BS(trapMa, trapMb, wm, wk, def_Msc_sdefi, def_Msc_sdefi, Position, tDef, np, Lae, sig_s, pdWid)

                updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)


                hE = Slab.h
                hD = Deck.h

                CalcLat = 2

                ' ALR rows hold intensity, two width terms and a position in mm. The load is
                ' spread over width beag centred on that position and clipped to the span.
                If NUMALR <> 0 Then
                    For counter = 1 To NUMALR

                        sdefi = lLoad.ALR(counter, 1)
                        smd = lLoad.ALR(counter, 2)
                        srd = lLoad.ALR(counter, 3)
                        LF6 = lLoad.ALR(counter, 4)


                        ' Example: LF6 = 1500, smd = 100, srd = 50, hE − hD = 70 gives beag = 340,
                        ' sDAI = 1.33, sd = 1.67, ssd = 0.34, so an intensity of 10 becomes 10 /
                        ' 0.34 ≈ 29.4.
                        beag = smd + 2 * srd + 2 * (hE - hD) ' Ineffective slab width + end distances
                        sDAI = PRISAVIAHelperCodelessFuncs.MAX(0, LF6 - beag / 2) / 1000

                        sd = PRISAVIAHelperCodelessFuncs.MIN(Lae * 1000, LF6 + beag / 2) / 1000
                        ssd = sd - sDAI
                        sdefi = sdefi / ssd

                        ' LFF factors moment and shear only; the deflection calls below use the
                        ' unfactored sdefi.
                        If lLoad.ALRt(counter) = "L" Then
                            LFF = UKpsf.live
                        Else
                            LFF = UKpsf.sdead
                        End If

                        psWid = 1000
                        pdWid = 1000


                        ' The zero test comes after LFF is set, and a zero row adds neither force
                        ' nor deflection.
                        If sdefi = 0 Then Continue For

                        ' A patch from sDAI to sd is built by superposition: a load from sDAI to
                        ' the span end, minus the same load from sd to the end when sd lies inside
                        ' the span.
                        calcMV_Trap_BS(trapMa, trapMb, trapRa, trapRb, sDAI, Lae, sdefi * LFF, sdefi * LFF, Position, tM, tV, np, pdWid, psWid, Lae)

                        UpdateForces_BS(CalcLat, kfac, SLTOT, udlT, LFF, np, Vsum, Msum, MsumF, tM, tV, rLeft, rRight, trapRa, trapRb)

                        If sd < Lae Then
                            calcMV_Trap_BS(trapMa, trapMb, trapRa, trapRb, sd, Lae, -sdefi * LFF, -sdefi * LFF, Position, tM, tV, np, pdWid, psWid, Lae)

                            UpdateForces_BS(CalcLat, kfac, SLTOT, udlT, LFF, np, Vsum, Msum, MsumF, tM, tV, rLeft, rRight, trapRa, trapRb)
                        End If

                        ' The row's type string picks the deflection sum; updateDeflection_BS adds
                        ' nothing for types other than "L", "S" and "D".
                        con_stage = lLoad.ALRt(counter)

                        calcY_Trap_BS(trapMa, trapMb, sDAI, Lae, sdefi, sdefi, Position, tDef, np, Lae, nyp, pdWid)

                        updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)

                        If sd < Lae Then

                            calcY_Trap_BS(trapMa, trapMb, sd, Lae, -sdefi, -sdefi, Position, tDef, np, Lae, nyp, pdWid)

                            updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)
                        End If

                        con_stage = "D"

                        ' For the D stage an "L" row counts at 0.1 and any other type in full,
                        ' with stiffness sig_s.
                        If lLoad.ALRt(counter) = "L" Then sdefi_open = driver_impact__on_repaint_defl Else sdefi_open = 1

                        calcY_Trap_BS(trapMa, trapMb, sDAI, Lae, sdefi * sdefi_open, sdefi * sdefi_open, Position, tDef, np, Lae, sig_s, pdWid)

                        updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)

                        If sd < Lae Then
                            calcY_Trap_BS(trapMa, trapMb, sd, Lae, -sdefi * sdefi_open, -sdefi * sdefi_open, Position, tDef, np, Lae, sig_s, pdWid)

                            updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)
                        End If

                    Next

                    ' Set after the ALR rows; UpdateForces_BS treats 3 the same as 2.
                    CalcLat = 3
                End If

                ' ALL rows give intensity, width terms, and start and end in mm, so the load
                ' covers start to end directly. AverageB_BS then replaces the 1000 mm default
                ' widths.
                If NUMALL <> 0 Then
                    For counter = 1 To NUMALL
                        sdefi = lLoad.all(counter, 1)
                        smd = lLoad.all(counter, 2)
                        srd = lLoad.all(counter, 3)
                        sDAI = lLoad.all(counter, 4) / 1000
                        sd = lLoad.all(counter, 5) / 1000

                        beag = smd + 2 * srd + 2 * (hE - hD)
                        ' pdWid becomes the moment width beb and psWid the shear width ber; the
                        ' deflection calls below also divide by pdWid.
                        Call AverageB_BS(sDAI, sd, beag, Lae, SPAN, SpanType, pdWid, psWid)

                        If lLoad.ALLt(counter) = "L" Then LFF = UKpsf.live Else LFF = UKpsf.sdead
                        If sdefi = 0 Then Continue For


                        calcMV_Trap_BS(trapMa, trapMb, trapRa, trapRb, sDAI, Lae, sdefi * LFF, sdefi * LFF, Position, tM, tV, np, pdWid, psWid, Lae)


                        UpdateForces_BS(CalcLat, kfac, SLTOT, udlT, LFF, np, Vsum, Msum, MsumF, tM, tV, rLeft, rRight, trapRa, trapRb)


                        If sd < Lae Then
                            calcMV_Trap_BS(trapMa, trapMb, trapRa, trapRb, sd, Lae, -sdefi * LFF, -sdefi * LFF, Position, tM, tV, np, pdWid, psWid, Lae)

                            UpdateForces_BS(CalcLat, kfac, SLTOT, udlT, LFF, np, Vsum, Msum, MsumF, tM, tV, rLeft, rRight, trapRa, trapRb)
                        End If

                        con_stage = lLoad.ALLt(counter)

                        calcY_Trap_BS(trapMa, trapMb, sDAI, Lae, sdefi, sdefi, Position, tDef, np, Lae, nyp, pdWid)

                        updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)

                        If sd < Lae Then
                            calcY_Trap_BS(trapMa, trapMb, sd, Lae, -sdefi, -sdefi, Position, tDef, np, Lae, nyp, pdWid)

                            updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)
                        End If

                        con_stage = "D"

                        If lLoad.ALLt(counter) = "L" Then sdefi_open = driver_impact__on_repaint_defl Else sdefi_open = 1


                        calcY_Trap_BS(trapMa, trapMb, sDAI, Lae, sdefi * sdefi_open, sdefi * sdefi_open, Position, tDef, np, Lae, sig_s, pdWid)

                        updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)


                        If sd < Lae Then
                            calcY_Trap_BS(trapMa, trapMb, sd, Lae, -sdefi * sdefi_open, -sdefi * sdefi_open, Position, tDef, np, Lae, sig_s, pdWid)

                            updateDeflection_BS(np, con_stage, Defisum, tDef, DefAsum, DefDSum)
                        End If


                    Next
                End If

            End If


            'displacement due to precamber if propped
            If (Deck.Prop) = 0 Then
                ' Prop deflection from the construction-stage reaction CS.Vpr with the long-term
                ' stiffness nt_acEIxt, with a different coefficient for one or two props; any
                ' other Prop value leaves .defpr as it was.
                .defpr = 0
            ElseIf (Deck.Prop) = 1 Then '----css
                .defpr = 0.020833333333333332 * (CS.Vpr) * (Lae * 1000) ^ 3 / (Deck.Em) / nt_acEIxt
            ElseIf (Deck.Prop) = 2 Then '-----csc
                .defpr = 0.035493827160493825 * (CS.Vpr) * (Lae * 1000) ^ 3 / (Deck.Em) / nt_acEIxt
            End If

            ' Default fire peak position, kept when there are no line loads.
            Fire.MposMax = SPAN / 2

            If NUMALL > 0 Or NUMALR > 0 Then
                ' Support shear is the larger accumulated reaction. Lv is the shear span Av / Va,
                ' but no less than a quarter of Leff.
                .Va = Math.Max(Math.Abs(rLeft), Math.Abs(rRight))
                .Lv = Math.Max(Math.Abs(.Av / .Va), (Slab.Leff) / 4)

                ' FindMax returns each array's peak and its position; only this branch replaces
                ' the closed-form values set earlier.
                PRISAVIAHelperCodelessFuncs.FindMax(Msum, Position, maxVal, maxPos)
                .Map = maxVal
                .MposMax = maxPos
                PRISAVIAHelperCodelessFuncs.FindMax(MsumF, Position, maxVal, maxPos)
                Fire.Ma = maxVal
                Fire.MposMax = maxPos

                PRISAVIAHelperCodelessFuncs.FindMax(Defisum, Position, maxDef, maxPos)
                .def = maxDef
                .DiposMax = maxPos
                PRISAVIAHelperCodelessFuncs.FindMax(DefAsum, Position, maxDef, maxPos)
                .defA = maxDef
                .DAposMax = maxPos
                PRISAVIAHelperCodelessFuncs.FindMax(DefDSum, Position, maxDef, maxPos)
                .defD = maxDef
                .DDposMax = maxPos

            End If

        End With


        ' For conType 2 on deep deck, imposed, superimposed and prop deflections are multiplied by
        ' 0.8 and the D stage by 0.7.
        If conType = 2 And typeofdeck = typeofdeck_index.Deep_Deck Then
            'reduction due to separation
            NS.def = Factor_of_safety_over_design * NS.def
            NS.defA = Factor_of_safety_over_design * NS.defA
            NS.defD = 0.7 * NS.defD 'dead load and superimposed dead load deflection
            NS.defpr = Factor_of_safety_over_design * NS.defpr

        End If

    End Sub

    ''' <summary>
    ''' Adds one load's sampled moment and shear into the running sums and mirrors them into NS.Mi
    ''' and NS.Vi. kfac is passed by value and recomputed here, so the caller's copy is never
    ''' changed. For kcount 1 it is Wuf/udlT (SLTOT 8 over udlT 12 gives 0.667); otherwise it is
    ''' 1/fac, which unfactors a line-load moment for MsumF. Ra and Rb add into rleft and rright,
    ''' including the negative ones from the subtracted part of a patch.
    ''' </summary>
    Public Sub UpdateForces_BS(kcount As Integer, kfac As Single, Wuf As Single, udlT As Single, fac As Single, np As Single,
                            ByRef Vsum() As Single, ByRef Msum() As Single, ByRef MsumF() As Single, tM() As Single, tV() As Single, ByRef rleft As Single, ByRef rright As Single, ByRef Ra As Single, ByRef Rb As Single)

        Dim i As Single
        If kcount = 1 Then
            kfac = Wuf / udlT
        Else
            kfac = 1 / fac
        End If

        For i = 1 To np
            Msum(i) = Msum(i) + tM(i)
            Vsum(i) = Vsum(i) + tV(i)
            MsumF(i) = MsumF(i) + (tM(i) * kfac)
            NS.Mi(i) = Msum(i)
            NS.Vi(i) = Vsum(i)
        Next

        rleft = rleft + Ra
        rright = rright + Rb
    End Sub


    ''' <summary>
    ''' Adds tDef into the sum chosen by def_Type ("L" → Defisum, "S" → DefAsum, "D" → DefDSum). Any
    ''' other string adds nothing, but NS.defii, defAi and defDi are still refreshed from all three
    ''' sums at each point.
    ''' </summary>
    Public Sub updateDeflection_BS(ByRef np As Single, ByRef def_Type As String, ByRef Defisum() As Single, ByRef tDef() As Single, ByRef DefAsum() As Single, ByRef DefDSum() As Single)

        Dim i As Single
        For i = 1 To np
            If def_Type = "L" Then Defisum(i) = Defisum(i) + tDef(i)
            If def_Type = "S" Then DefAsum(i) = DefAsum(i) + tDef(i)
            If def_Type = "D" Then DefDSum(i) = DefDSum(i) + tDef(i)
            NS.defii(i) = Defisum(i)
            NS.defAi(i) = DefAsum(i)
            NS.defDi(i) = DefDSum(i)
        Next

    End Sub


#Region "Loads"

    ''' <summary>
    ''' Multiplies each unfactored lLoad part by its UKpsf factor: dead for dld, dlc and reinft,
    ''' live for ilo and ilp, sdead for scs, sfi and ssd. All outputs are ByRef and overwrite the
    ''' caller's values.
    ''' </summary>
    Public Sub GetFactoredLoad_UDL_BS(ByVal EC_combination_case As en_load_combination, ByRef dld As Single, ByRef dlc As Single, ByRef ilo As Single, ByRef scs As Single, ByRef sfi As Single, ByRef ilp As Single, ByRef ssd As Single, ByRef reinf As Single)

        dld = lLoad.dld * UKpsf.dead
        dlc = lLoad.dlc * UKpsf.dead
        ilo = lLoad.ilo * UKpsf.live
        scs = lLoad.scs * UKpsf.sdead
        sfi = lLoad.sfi * UKpsf.sdead
        ilp = lLoad.ilp * UKpsf.live
        ssd = lLoad.ssd * UKpsf.sdead
        reinf = (lLoad.reinft) * UKpsf.dead
    End Sub


    ''' <summary>
    ''' Construction-stage version: dead factor on dld, dlc and reinft, live factor on ilc. Callers
    ''' receive the values in this parameter order, whatever their own variables are named.
    ''' </summary>
    Public Sub GetFactoredLoad_UDL(ByRef dld As Single, ByRef dlc As Single, ByRef ilc As Single, ByRef Reinf As Single)

        dld = lLoad.dld * UKpsf.dead
        dlc = lLoad.dlc * UKpsf.dead
        ilc = lLoad.ilc * UKpsf.live
        Reinf = (lLoad.reinft) * UKpsf.dead
    End Sub



#End Region


#Region "Deflection"

    '*********************************************************************************************
    'Purpose        : Deflection due to trapezoidal loading.
    'Inputs        :  1. wam - load intensity at distance xam from end A
    '                    2.wbm - load intensity at the far end
    '*********************************************************************************************

    Public Sub calcY_Trap_BS(ByRef Ma As Single, ByRef Mb As Single, ByRef xam As Single, ByRef xb As Single,
                          ByRef wam As Single, ByRef wbm As Single, ByRef Position() As Single, ByRef def() As Single,
                          ByRef np As Single, ByRef L As Single, ByRef Ix As Single, ByRef beb As Single)


        ' Deflection along a simple span under the same trapezoid as calcMV_Trap_BS (wam at xam
        ' rising to wbm at L), by double integration with Macaulay terms. Downward sag is
        ' positive, scaled by 1000/beb. ReDim clears def on every call, so callers accumulate
        ' through updateDeflection_BS.
        ReDim def(nPoints)
        Dim counter, spacing As Single
        Dim xa, xi, Ra, Rb, wa, wb, E, I As Single
        Dim c1, c2 As Single

        Const p_to_m_Factor = 1000

        ' Works in N and mm: lengths × 1000 and intensities / 1000, with E and Ix in the units
        ' noted inline.
        Dim Lmm As Single = L * p_to_m_Factor ' Convert to mm
        xa = xam * p_to_m_Factor ' Convert to mm
        wa = wam / p_to_m_Factor 'Convert to N/mm
        wb = wbm / p_to_m_Factor
        E = Deck.Em ' N/mm2
        I = Ix ' mm4
        Ra = wa / 2 / Lmm * (Lmm - xa) ^ 2 + (wb - wa) / 6 / Lmm * (Lmm - xa) ^ 2
        Rb = (wa + wb) / 2 * (Lmm - xa) - Ra


        ' c1 is the integration constant (over EI) that makes deflection zero at x = L as well as
        ' at x = 0. For a full uniform load (xa = 0) it is −wa·L³/(24EI), and with Ra = wa·L/2
        ' midspan gives −5wa·L⁴/(384EI), which the final negation turns positive.
        c1 = -wa / (24 * E * I * Lmm) * (Lmm - xa) ^ 2 * (Lmm ^ 2 + 2 * xa * Lmm - xa ^ 2)

        c1 = c1 - (wb - wa) / (360 * E * I * Lmm) * (Lmm - xa) ^ 2 * (7 * Lmm ^ 2 + 6 * xa * Lmm - 3 * xa ^ 2)

        c2 = c1
        spacing = (L) / (nPoints - 1)

        For counter = 1 To nPoints
            xi = spacing * (counter - 1) * p_to_m_Factor 'mm
            ' c1 is rebuilt from the stored constant c2 at each point, so every sample is
            ' independent of the one before.
            c1 = c2 * xi ' here reset c1, careful here


            c1 = c1 + Ra * xi ^ 3 / 6 / E / I - wa / 24 / E / I * delta(xi, xa, 4)
            c1 = c1 - (wb - wa) / 120 / E / I / (Lmm - xa) * delta(xi, xa, 5)


            def(counter) = (-c1) * p_to_m_Factor / beb
        Next

    End Sub


    ''' <summary>
    ''' Macaulay bracket: zero before A, (x − A)ⁿ from A onward. Example: delta(2, 1.5, 2) = 0.25,
    ''' delta(1, 1.5, 2) = 0.
    ''' </summary>
    Function delta(ByRef x As Single, ByRef A As Single, ByRef n As Single) As Single

        'This function eliminates the use of the If statement in various functions
        If x < A Then
            delta = 0
        Else
            delta = (x - A) ^ n
        End If

    End Function

    ''' <summary>
    ''' Average effective widths over a load patch from xs to xe, cut into 10 strips. Each strip's
    ''' midpoint distance x to the nearer support (mirrored on SPAN) gives a width bm/1000 + k(1 −
    ''' x/L)x. For the moment width beb, k is 2 on single spans and 4/3 otherwise; for the shear
    ''' width ber, k is 1. Averages are capped at 1.8 and returned × 1000. Example: bm = 340, L = 4,
    ''' a narrow patch at 2 gives beb 2.34 → capped to 1800, and ber about 1340.
    ''' </summary>
    Public Sub AverageB_BS(ByRef xs As Single, ByRef xe As Single, ByRef bm As Single, ByRef L As Single, ByRef SPAN As Single, ByRef SpanType As Single, ByRef beb As Single, ByRef ber As Single)

        Dim csb As Single, csr As Single

        Const point_pieces = 10
        Dim no_of_Pts As Single = point_pieces + 1
        Dim x(no_of_Pts) As Single, xo(no_of_Pts) As Single
        Dim p_counter, intg, intgr, spacing_along_x As Single

        intg = 0
        intgr = 0

        spacing_along_x = (xe - xs) / (no_of_Pts - 1)
        For p_counter = 0 To no_of_Pts - 1
            xo(p_counter) = xs + (p_counter) * spacing_along_x
            ' Index 0 only seeds xo; strip values start at index 1, each strip spacing_along_x
            ' wide.
            If p_counter > 0 Then
                x(p_counter) = PRISAVIAHelperCodelessFuncs.MIN((xo(p_counter) + xo(p_counter - 1)) / 2, (SPAN - (xo(p_counter) + xo(p_counter - 1)) / 2))

                If SpanType = spanType_index.stSINGLE Then 'single span
                    csb = bm / 1000 + 2 * (1 - x(p_counter) / L) * x(p_counter)
                Else
                    csb = bm / 1000 + (4 / 3) * (1 - x(p_counter) / L) * x(p_counter)
                End If

                csr = bm / 1000 + (1 - x(p_counter) / L) * x(p_counter)

                intg = intg + csb * (spacing_along_x)
                intgr = intgr + csr * (spacing_along_x)
            End If
        Next
        beb = intg / (xe - xs)
        ber = intgr / (xe - xs)
        beb = PRISAVIAHelperCodelessFuncs.MIN(beb, 1.8) * 1000
        ber = PRISAVIAHelperCodelessFuncs.MIN(ber, 1.8) * 1000

    End Sub

    '*********************************************************************************************
    'Purpose        : returns cs/cst forces for unequal spans.
    'Inputs        :  1. w1 - max udl
    '                    2.w2h, w2s - min udl
    '*********************************************************************************************
    Public Sub calcUnequalSpans_BS(ByRef w1 As Single, ByRef w2h As Single, ByRef w2s As Single, ByRef Msag As Single, ByRef Mhog As Single, ByRef MaPn As Single,
                                   ByRef defC_max As Single, ByRef Ras As Single, ByRef Rah As Single, ByRef Rbh As Single, ByRef VaM As Single, ByRef xc_max As Single,
                                   ByRef RcUP As Single)

        ' Two-span beam with unequal spans: w1 on the long span Lmax, w2h or w2s on the short one.
        ' Mhog is the support moment and Rbh the middle reaction. Ras is the outer reaction with
        ' w2s, and Msag is the moment at zero shear (xlim = Ras/w1). Example: Lmax = 4, Lmin = 3,
        ' w1 = 10, w2h = 6, w2s = 4 gives Mhog = 802/56 ≈ 14.3, Ras ≈ 16.66, xlim ≈ 1.67, Msag ≈
        ' 13.9.
        Dim nW As Single, Lmin As Single, Lmax As Single, A As Single, B As Single
        Dim defc_inc As Single, x As Single, xinc As Single, xlim As Single, k1 As Single
        Dim xdef_max As Single
        Dim QmaxSpan As Single
        Dim LEFF1 As Single
        Dim counter As Single

        LEFF1 = Deck.Leff

        ' The short span is reduced by the same amount by which Deck.Leff differs from the longer
        ' nominal span; the two lengths are then ordered into Lmax and Lmin.
        Lmin = PRISAVIAHelperCodelessFuncs.MIN(SPAN1, SPAN2) + (LEFF1 - PRISAVIAHelperCodelessFuncs.MAX(SPAN1, SPAN2))
        Lmax = PRISAVIAHelperCodelessFuncs.MAX(LEFF1, Lmin)
        Lmin = PRISAVIAHelperCodelessFuncs.MIN(LEFF1, Lmin)

        Mhog = (w1 * Lmax ^ 3 + w2h * Lmin ^ 3) / 8 / (Lmax + Lmin)
        Rbh = (w1 * Lmax ^ 2 * (Lmax + 4 * Lmin) + w2h * Lmin ^ 2 * (Lmin + 4 * Lmax)) / 8 / Lmax / Lmin
        Ras = (w1 * Lmax ^ 2 * (3 * Lmax + 4 * (Lmin)) - w2s * Lmin ^ 3) / 8 / Lmax / (Lmax + (Lmin))

        xlim = (w1 * Lmax ^ 2 * (3 * Lmax + 4 * (Lmin)) - w2s * Lmin ^ 3) / 8 / w1 / Lmax / (Lmax + (Lmin))
        xc_max = xlim
        Msag = Ras * xlim - w1 * xlim ^ 2 / 2

        ' now calculate the deflection due to the concrete and deck weight along the longer span
        k1 = lLoad.dlc + lLoad.dld
        ' Long-span deflection under unfactored k1 on both spans. QmaxSpan is that case's outer
        ' reaction, and the expression is zero at x = 0 and x = Lmax. The scan steps by Lmax/50
        ' starting one step in and keeps the largest value.
        QmaxSpan = (k1 * Lmax ^ 2 * (3 * Lmax + 4 * (Lmin)) - k1 * Lmin ^ 3) / 8 / Lmax / (Lmax + (Lmin))
        x = 0
        defC_max = 0
        xdef_max = 0
        nW = 51
        xinc = Lmax / (nW - 1)
        For counter = 1 To nW
            x = x + xinc
            defc_inc = 1 / Deck.Em / Deck.Ix * (-QmaxSpan * x ^ 3 / 6 + k1 * x ^ 4 / 24 + (QmaxSpan * Lmax ^ 2 / 6 - k1 * Lmax ^ 3 / 24) * (x)) * (1000) ^ 3
            If defc_inc > defC_max Then
                xdef_max = x
                defC_max = defc_inc
            End If
        Next

        ''get reaction for hogging moment
        xlim = (w1 * Lmax ^ 2 * (3 * Lmax + 4 * (Lmin)) - w2h * Lmin ^ 3) / 8 / w1 / Lmax / (Lmax + (Lmin))
        ' Same outer reaction with the lighter w2h on the short span. MaPn is the sagging moment
        ' at its zero-shear point. VaM = Rah − w1·Lmax is the inner-support shear of the long
        ' span.
        Rah = (w1 * Lmax ^ 2 * (3 * Lmax + 4 * (Lmin)) - w2h * Lmin ^ 3) / 8 / Lmax / (Lmax + (Lmin))
        MaPn = Rah * xlim - w1 * xlim ^ 2 / 2

        VaM = Rah - w1 * Lmax

        ' Establish RcUP
        A = Lmax 'Max span
        ' RcUP takes B as the nominal shorter span, loaded with unfactored dld, and subtracts the
        ' w1 term from span A, so it can come out negative.
        B = PRISAVIAHelperCodelessFuncs.MIN(SPAN1, SPAN2) ' Min span
        RcUP = (lLoad.dld) * B ^ 2 * (3 * B + 4 * A) - w1 * A ^ 3
        RcUP = RcUP / 8 / B / (A + B)

    End Sub

#End Region

#Region "Double"
    ''*********************************************************************************************
    ''Purpose        : returns cs forces for doubleEqualSpans.
    'IPs    dld  - superimposed dead load (concrete plus finishes) (Factored)
    ' dlc  - concrete weight (Factored)
    ' ilc - live load (Factored)
    '*********************************************************************************************
    Public Sub calcDoubleEqual_BS(ByVal L As Double, ByVal dld As Single, ByVal dlc As Single, ByVal ilc As Single)

        ' Double equal span model with an iterated hogging stiffness. On the first run (.noruns =
        ' 1) it initialises double_equal, writes coefficient results, sets .noruns to 2, reloads
        ' loads and calls calcCSForces_BS again. That nested call returns here with .noruns = 2
        ' and does the full analysis; afterwards the outer call exits. The full pass solves three
        ' load cases, each without and then with ponding, and keeps the larger of coefficient and
        ' model forces.
        Dim Ecc As Single
        Dim Rdash As Single
        Dim Deltad As Single, Deltaw As Single
        Dim res_Rdash As Single

        Dim IxGross As Single
        Dim n_concrete_weight, n_imposed_live_load, Ral_ud, Dz As Single
        Dim n_props As Integer
        Dim n_run As Integer
        Dim calc_flag As Single
        Dim Big_M, Bommoment As Single
        Dim reinf As Single
        Dim dlcPond0_X As Single
        With double_equal
            n_run = .noruns
            If n_run = 1 Then .Init()
            .inp_SPAN = L
            .inp_EIh = (Deck.Ixh) / 1000000000000.0# * (Deck.Em) * (10 ^ 9)
            .inp_EIs = (Deck.Ix) / 1000000000000.0# * (Deck.Em) * (10 ^ 9)

            ' Same coefficients as the two-span set in calcCSForces_BS, applied to the factored
            ' values passed in.
            n_concrete_weight = 0.07 * dld + 0.07 * dlc + 0.262 * ilc / 3
            n_imposed_live_load = 0.125 * dld + 0.125 * dlc + 0.25 * ilc / 3

            Ral_ud = 1.25 * dld + 1.25 * dlc + 2.5 * ilc / 3

            Dz = 0.0054 * (lLoad.dlc + lLoad.dld)
            ' Prop forces here use dlc + dld only; getPropForces in calcCSForces_BS overwrites
            ' them after this Sub returns.
            n_props = (Deck.Prop + 1) * SpanType
            '***************************************************************************************
            If (Deck.Prop = 1) Then
                CS.defP = 0
                If n_props >= 3 Then
                    CS.Vpr = 1.1 * (lLoad.dlc + lLoad.dld) * L
                Else
                    CS.Vpr = 1.25 * (lLoad.dlc + lLoad.dld) * L
                End If
            ElseIf (Deck.Prop = 2) Then
                CS.defP = Dz
                CS.Vpr = 1.1 * (lLoad.dlc + lLoad.dld) * L
            Else
                CS.defP = 0
                CS.Vpr = 0
            End If
            '***************************************************************************************
            CS.MaPn = n_concrete_weight * (L) ^ 2 * 1
            CS.Man = n_imposed_live_load * (L) ^ 2 * 1
            CS.Va = Ral_ud * (L) * 1
            CS.def = Dz * (L) * (L * 1000) ^ 3 / (Deck.Em) / (Deck.Ix)

            ' calcLoads refreshes lLoad before the nested call. .noruns is still 2 when it
            ' returns, so the outer call stops here.
            If n_run = 1 Then
                .noruns = 2
                CS.def1 = CS.def
                MainController.calcLoads(conStage, calc_flag)
                dld = lLoad.dld
                dlc = lLoad.dlc
                ilc = lLoad.ilc
                lLoad.dlcP_case1 = lLoad.dlcp
                Call calcCSForces_BS()
                If .noruns = 2 Then Exit Sub
            End If
            Deck.Ixh_h_case1 = IxGross
            Deltad = CS.Man
            Deltaw = CS.MaPn
            Rdash = CS.Va
            res_Rdash = 0
            Ecc = 0
            Bommoment = CS.Va * 1000
            Big_M = Math.Max(Deltad, Deltaw)
            CS.def_Case1exclPond = CS.def1
            CS.def_Case1inclPond = CS.def

            ' Deflections are cleared before each case, so def1 (without ponding) and def (with
            ' ponding) are not mixed with earlier values.
            CS.def = 0
            CS.def1 = 0

            MainController.calcLoads(conStage, calc_flag)
            reinf = 0
            GetFactoredLoad_UDL(dld, dlc, ilc, reinf)
            .inp_EIh = (Deck.Ixh) / 1000000000000.0# * (Deck.Em) * (10 ^ 9)
            .inp_EIs = (Deck.Ix) / 1000000000000.0# * (Deck.Em) * (10 ^ 9)

            ' Case 1: w1 is the full factored load and w2 dead load only, × 1000 for the model.
            ' Deflection is the larger absolute of res_d1 and res_d2, × 1000.
            .inp_w1 = (dld + dlc + ilc) * 1000
            .inp_w2 = dld * 1000
            calcDoubleEqual_iterative_BS(IxGross)
            CS.def1 = Math.Max(Math.Abs(.res_d1), Math.Abs(.res_d2)) * 1000
            CS.def = CS.def1

            'to work out sigma sag sls and sigma hog for sls combination
            MainController.calcLoads(conStage, calc_flag)

            lLoad.dlcP_case2 = lLoad.dlcp
            'load condition, SLS combination, case 2
            dlcPond0_X = lLoad.dlcp
            ' Case 2 adds the ponding load dlcp to w1; the forces taken below come from this
            ' solve.
            .inp_w1 = (dld + dlc + ilc + dlcPond0_X) * 1000
            .inp_w2 = dld * 1000
            calcDoubleEqual_iterative_BS(IxGross)
            CS.def = Math.Max(Math.Abs(.res_d1), Math.Abs(.res_d2)) * 1000

            CS.def_Case2exclPond = CS.def1
            CS.def_Case2inclPond = CS.def

            Deck.Ixh_s_case2 = IxGross


            ' Model results are divided by 1000 to match the coefficient values they are compared
            ' with.
            Dim M_H As Single = .res_Mhmax / (1000)
            Dim M_A As Single = .res_Msmax / (1000)
            Dim R_s As Single = (.res_S1 + .res_S2) / (1000)
            Dim Ras As Single = .res_R_a / (1000)
            Dim V_M As Single = .res_S1 / (1000)

            ' Envelope of coefficient and model. When the coefficient hogging moment governs, MaPn
            ' comes from the coefficients and VaM and RLM are 0; otherwise all three come from the
            ' model.
            CS.Man = Math.Max(Deltad, M_H)
            CS.Map = Math.Max(Deltaw, M_A)
            'now we have the cs sagging bm, we get the reaction associated

            If Deltad >= M_H Then
                CS.MaPn = Deltaw
                CS.VaM = Ecc
                CS.RLM = res_Rdash
            Else
                CS.MaPn = M_A
                CS.VaM = V_M
                CS.RLM = Ras
            End If

            If Deltaw >= M_A Then
                CS.RLP = res_Rdash
            Else
                CS.RLP = Ras
            End If

            CS.Va = Math.Max(Rdash, R_s)
            ' Bommoment starts as 1000 × the coefficient shear and is halved before comparison
            ' with the model's support shears.
            Bommoment = Math.Max(Bommoment / 2, Math.Max(.res_S1, .res_S2))
            Big_M = Math.Max(Big_M, Math.Max(M_H, M_A))


            .pri_MAX_MOMENT = Big_M
            .pri_MAX_SHEAR = Bommoment / 1000
            .pri_MAX_REACTION = Math.Max(Rdash, R_s)


            'SLS, Case 3, live = 0
            CS.def = 0
            CS.def1 = 0
            ' Case 3, no live load: both spans carry unfactored dead load, first with
            ' dlc_no_ponding_unfact, then after calcLoads with dlc. The hogging stiffness from the
            ' second solve is stored as Ixh_sls_case3.
            dld = lLoad.dld
            dlc = lLoad.dlc_no_ponding_unfact
            .inp_w1 = (dld + dlc) * 1000
            .inp_w2 = (dld + dlc) * 1000
            calcDoubleEqual_iterative_BS(IxGross)
            CS.def1 = Math.Max(Math.Abs(.res_d1), Math.Abs(.res_d2)) * 1000
            CS.def = CS.def1

            MainController.calcLoads(conStage, calc_flag)

            lLoad.dlcP_case3 = lLoad.dlcp
            'load condition, SLS combination, case 3
            dld = lLoad.dld
            dlc = lLoad.dlc
            .inp_w1 = (dld + dlc) * 1000
            .inp_w2 = (dld + dlc) * 1000
            calcDoubleEqual_iterative_BS(IxGross)
            Deck.Ixh_sls_case3 = IxGross

            CS.def = Math.Max(Math.Abs(.res_d1), Math.Abs(.res_d2)) * 1000
            CS.def_Case3exclPond = CS.def1
            CS.def_Case3inclPond = CS.def

            ' The section modulus uses the larger distance to an extreme fibre. The hogging stress
            ' uses the iterated hogging stiffness, the sagging stress Deck.Ix.
            Dim Z As Single = PRISAVIAHelperCodelessFuncs.MAX(Deck.yp, Deck.h - Deck.yp)
            CS.sigma_sag_sls = (.res_Msmax) * 1000 / (Deck.Ix / Z)
            CS.sigma_hog_sls = (.res_Mhmax) * 1000 / (Deck.Ixh_sls_case3 / Z)

            ' Stresses become ratios of py, and ufs.cs is raised if either ratio exceeds it.
            ufs.sls_sigma_hog = CS.sigma_hog_sls / Deck.py
            ufs.sls_sigma_sag = CS.sigma_sag_sls / Deck.py

            Dim sls_sigma_max As Single
            sls_sigma_max = System.Math.Max(ufs.sls_sigma_hog, ufs.sls_sigma_sag)
            If ufs.cs < sls_sigma_max Then ufs.cs = sls_sigma_max
        End With

    End Sub


    '*********************************************************************************************
    ' Iterates the hogging stiffness of the double equal span model
    ' until the maximum support shear converges
    '*********************************************************************************************



    Public Sub calcDoubleEqual_iterative_BS(ByRef Ixh As Single)

        ' Fixed-point loop. It solves, takes the larger support shear d1 and sets the hogging
        ' stiffness to Deck.Ixh × (EIhog_k + EIhog_m × d1 / (CS.Vr × 1000)), floored at 0.1 ×
        ' Deck.Ixh. It then solves again and repeats until the shears before and after the update
        ' differ by no more than 5. Ixh returns the last stiffness. Example: EIhog_k = 0.6,
        ' EIhog_m = 0.4, d1 = 5000, CS.Vr = 10 gives factor 0.8.
        Dim d1 As Single
        Dim EIx1 As Single
        Dim Eac As Single
        Dim bending_moment_case2 As Single

        d1 = 0 'Set equal to zero to ensure that the loop is always run
        bending_moment_case2 = 100

        Dim WIDUET As Single, W1 As Single, dummu_Ms As Single, def As Single, Asmpt As Single, dummu_Ms2 As Single, dummu_Ms3 As Single
        Dim des_string As String = String.Empty

        Dim iterations As Single = 0
        '****************************************************************************************
        Dim chk As Boolean = (iterations <> 0)
        Call BSDesignChecks.chkV(chk, WIDUET, W1, dummu_Ms, def, Asmpt, dummu_Ms2, dummu_Ms3, des_string)
        iterations = CSng(chk)
        '****************************************************************************************

        With double_equal
            ' Analyse I(2 span) for Ixh
            Do While (Math.Abs(d1 - bending_moment_case2) > 5)

                double_equal.solver()
                d1 = PRISAVIAHelperCodelessFuncs.MAX(CSng(double_equal.res_S1), CSng(double_equal.res_S2))

                ' Scaling always starts from Deck.Ixh, not from the last pass, so each pass
                ' depends only on the latest shear; CS.Vr must be nonzero.
                EIx1 = Math.Max(0.1 * Deck.Ixh, Deck.Ixh * (Deck.EIhog_k + Deck.EIhog_m * (d1 / (CS.Vr * 1000))))
                Eac = EIx1 * Deck.Em / 1000

                ' The solver reads its hogging stiffness as EIx1 × Em / 1000.
                .inp_EIh = Eac
                Ixh = EIx1
                double_equal.solver()
                bending_moment_case2 = PRISAVIAHelperCodelessFuncs.MAX(CSng(double_equal.res_S1), CSng(double_equal.res_S2))
            Loop

        End With
    End Sub

    ''' <summary>
    ''' Passes the construction-stage moments to PRISAVIAHelperCodelessFuncs.RedistributeBM and
    ''' stores ManW, VaW and pdist in CS. It reads CS.MaPn, CS.Man and CS.Va, so it must run after
    ''' they are written.
    ''' </summary>
    Public Sub RedistributeBM_for_BMcheck()
        ' Redistribution of end and mid span moments

        ' Skip for a single unpropped span
        If (SpanType = spanType_index.stSINGLE) And (Deck.Prop) = 0 Then Exit Sub

        Dim wB, Lb, MaPn, Man, VaM As Single
        Dim ManW, VaW, pdist As Single
        Dim notUsed As Single = Single.NaN

        ' wB is MrP scaled by py / pyR.
        wB = Deck.MrP * (Deck.py) / (Deck.pyR)

        Lb = (Deck.Leff)
        MaPn = (CS.MaPn)
        Man = (CS.Man)
        VaM = (CS.Va)

        ' The prop count and pdlim go in with span and forces; notUsed (NaN) fills the slots this
        ' caller does not use.
        PRISAVIAHelperCodelessFuncs.RedistributeBM((Deck.Prop), pdlim, Lb, wB, MaPn, Man, VaM, notUsed, notUsed, ManW, VaW, pdist, notUsed, notUsed)

        CS.ManW = ManW
        CS.VaW = VaW
        CS.pdist = pdist
    End Sub

#End Region

End Module
