' Writes the construction-stage design checks (bending, combined effects and deflection) and the
' start of the normal-stage section into a C1PrintDocument. The values it shows are already
' computed and held in m_rd.PRISAVIA; the code only formats them. The one exception is a few
' display-level terms, such as the phi factor times a moment resistance, or span in millimetres
' divided by a limit ratio. Each section follows the same steps: write a caption, get a table from
' C1_FillTable, fill cells from the results, then call Doc.RenderBlock. The order of the calls
' therefore sets the order of the sections in the document. The span-count field nospans is shared
' and is recomputed by each check that needs it, and the client setting switches some of the
' wording.
Imports C1.C1PrintDocument
Imports ComSlabApp.ComSlabController
Imports ComSlabRes
Imports PRISAVIA


Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Reports sagging bending for every case and hogging bending only when there are at least two
    ''' spans. Each shows the applied moment, the factored resistance, the stored unity factor and a
    ''' PASS or FAIL verdict.
    ''' </summary>
    Private Sub csPrntBendingCheck(ByVal Doc As C1PrintDocument)
        Dim T As New RenderTable(Doc)

        C1_Caption2(Doc, "Bending Resistance Check (AS/NZS 4600:2018 Clause 3.3.2 and/or Section 8)", 0)

        T = C1_FillTable(Doc, "", Font_Caption2, 3, {"30%", "20%", "20%", "10%", "20%"})

        ' nospans is a class-level field derived from the deck and span settings. For example,
        ' deck_Prop 0 with spanType 1 gives (0+1)*1 = 1, and deck_Prop 1 with spanType 2 gives
        ' (1+1)*2 = 4. A value of 1 suppresses the redistribution note and the hogging table.
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType

        If nospans <> 1 Then
            ' The redistribution note appears only when cs_pdist is nonzero and there is more than
            ' one span.
            If m_rd.PRISAVIA.cs_pdist <> 0 Then
                C1_Regular(Doc, "*** Note: Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance.", 0, 0)
            End If
        End If

        C1_Caption2(Doc, "Sagging", False)

        ' The location note is written only for two-span decking whose spans differ by more than
        ' 0.01. Spans of 3.00 and 3.005 count as equal here.
        If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
            C1_FillTableCell(T, 0, 0, "Max applied moment is at " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00") & " m from support in longer span", Font_Regular, , 5, 1)
        End If

        C1_FillTableCell(T, 1, 0, "Max applied moment ", Font_Regular, , 1, 1)
        C1_FillTableCell(T, 1, 1, Format(m_rd.PRISAVIA.cs_Map, "#0.00 kNm/m"), Font_Regular, , 1, 1)

        C1_FillTableCell(T, 2, 0, "Moment resistance ", Font_Regular, , 1, 1)
        ' The displayed resistance is the phi factor times cs_MrP, while the unity factor beside
        ' it is the stored ufs_aaP, not a ratio recomputed from these two cells.
        C1_FillTableCell(T, 2, 1, Format(ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrP, "#0.00 kNm/m"), Font_Regular, , 1, 1)

        C1_FillTableCell(T, 2, 2, "Unity Factor", Font_Regular, , 1, 1)
        C1_FillTableCell(T, 2, 3, Format(m_rd.PRISAVIA.ufs_aaP, "#0.00"), Font_Regular, , 1, 1)

        ' The threshold is strictly greater than 1, so exactly 1.00 passes. A factor of 1.004
        ' prints as "1.00" but still shows FAIL, because the test uses the unrounded value.
        If m_rd.PRISAVIA.ufs_aaP > 1 Then
            C1_FillTableCell(T, 2, 4, "FAIL", Font_Regular, Color.Red, 1, 1, 1)
        Else
            C1_FillTableCell(T, 2, 4, "PASS", Font_Regular, Color.Blue, 1, 1, 1)
        End If

        ' The sagging table must be rendered before T is reassigned below, otherwise it would be
        ' lost when the hogging table replaces it.
        Doc.RenderBlock(T)

        If nospans >= 2 Then

            C1_Caption2(Doc, "Hogging", False)

            ' The hogging table reuses the same five column widths so that its columns line up
            ' with the sagging table above.
            T = C1_FillTable(Doc, "", Font_Caption2, 2, {"30%", "20%", "20%", "10%", "20%"})

            C1_FillTableCell(T, 0, 0, "Applied moment ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 0, 1, Format(m_rd.PRISAVIA.cs_ManW, "#0.00 kNm/m"), Font_Regular, , 1, 1)

            C1_FillTableCell(T, 1, 0, "Moment resistance", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 1, 1, Format(ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrN, "#0.00 kNm/m"), Font_Regular, , 1, 1)

            C1_FillTableCell(T, 1, 2, "Unity Factor ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 1, 3, Format(m_rd.PRISAVIA.ufs_aaN, "#0.00"), Font_Regular, , 1, 1)

            If m_rd.PRISAVIA.ufs_aaN > 1 Then
                C1_FillTableCell(T, 1, 4, "FAIL ", Font_Regular, Color.Red, 1, 1, 1)
            Else
                C1_FillTableCell(T, 1, 4, "PASS ", Font_Regular, Color.Blue, 1, 1, 1)
            End If


            Doc.RenderBlock(T)
        End If

    End Sub

    ''' <summary>
    ''' Prints the bending/web-crushing, bending/shear, uplift and serviceability support
    ''' interaction checks. Each verdict uses the larger of two stored unity factors, one for the
    ''' maximum-hogging case and one for the maximum-reaction or maximum-shear case.
    ''' </summary>
    Private Sub csPrntCombinedEffectsCheck(ByVal Doc As C1PrintDocument)
        Dim T As New RenderTable(Doc)
        Dim TextInsertion1 As String
        Dim TextInsertion2 As String

        C1_Caption2(Doc, "Combined Effects", False)

        C1_Caption3Left(Doc, "Bending and Web Crushing (BS EN 1993-1-3 Clause 6.1.11)")

        T = C1_FillTable(Doc, "", Font_Caption2, 5, {"30%", "20%", "20%", "10%", "20%"})

        ' Recomputed here, using the same formula as the bending check, so this section does not
        ' depend on the bending check having run first.
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType

        If nospans <> 1 Then
            If m_rd.PRISAVIA.cs_pdist <> 0 Then
                C1_Regular(Doc, "*** Note: Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance.", 0, 0)
            End If
        End If

        ' The expression shown is (V/Pw + M/(phi*MrN))/1.25 followed by the stored factor ufs_ee1.
        ' For example, V=10, Pw=20, M=5 and phi*MrN=10 give (0.5+0.5)/1.25 = 0.80. The printed
        ' result comes from ufs_ee1, not from this arithmetic. The second string uses the
        ' maximum-reaction values and ufs_ee2.
        TextInsertion1 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / 1.25 = {4:#0.00}", m_rd.PRISAVIA.cs_VaW, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManW, ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_ee1)
        TextInsertion2 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / 1.25  = {4:#0.00}", m_rd.PRISAVIA.cs_VaWMaxReac, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManWMaxReac, ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_ee2)
        ' The NZ client gets both worked expressions followed by the governing factor. Other
        ' clients get only a single design unity factor row.
        If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NewZeland_F_D Then
            C1_FillTableCell(T, 2, 0, "1. Maximum hogging: " & vbCrLf & TextInsertion1, Font_Regular, , 5, 1)
            C1_FillTableCell(T, 3, 0, "2. Maximum reaction: ", Font_Regular, , 5, 1)
            C1_FillTableCell(T, 4, 0, TextInsertion2, Font_Regular, , 2, 1)
            C1_FillTableCell(T, 4, 2, "Unity Factor ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 4, 3, String.Format("{0:#0.00}", Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2)), Font_Regular, , 1, 1)

            ' The governing factor is the larger of the two cases, so one case over 1 fails the
            ' whole check.
            If Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2) > 1 Then
                C1_FillTableCell(T, 4, 4, "FAIL ", Font_Regular, Color.Red, 1, 1, 1)
            Else
                C1_FillTableCell(T, 4, 4, "PASS ", Font_Regular, Color.Blue, 1, 1, 1)
            End If
        Else
            C1_FillTableCell(T, 3, 0, "Design unity factor ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2), "#0.00"), Font_Regular, , 1, 1)

            If Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2) > 1 Then
                C1_FillTableCell(T, 3, 3, "FAIL ", Font_Regular, Color.Red, 1, 1, 1)
            Else
                C1_FillTableCell(T, 3, 3, "PASS ", Font_Regular, Color.Blue, 1, 1, 1)
            End If
        End If

        Doc.RenderBlock(T)

        C1_Caption3Left(Doc, "Bending and Shear (AS/NZS 4600:2018 Clause 3.3.5)")

        ' A stored ufs_dd of exactly zero is treated as low shear, and the table is replaced by a
        ' note.
        If m_rd.PRISAVIA.ufs_dd = 0 Then
            C1_Regular(Doc, "*** Note: Low shear - This check is not required", 0, 0)
        Else
            If nospans <> 1 Then
                If m_rd.PRISAVIA.cs_pdist <> 0 Then
                    C1_Regular(Doc, "***Note:  Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance", _
                        0, 0)
                End If
            End If

            T = C1_FillTable(Doc, "", Font_Caption2, 4, {"30%", "20%", "50%"})
            ' Rows 1 and 2 list the moment and shear for the hogging case and the shear case. Only
            ' their worst factor is shown on row 3.
            C1_FillTableCell(T, 0, 0, "Design unity factor is calculated from either 3.3.5(1) or 3.3.5(4) depending on the respective magnitudes of the applied moment and shear.", _
                 Font_Regular, , 3, 1)

            If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NewZeland_F_D Then
                TextInsertion1 = String.Format("1. Maximum hogging: Mmax = {0:#0.00} kNm/m  & V = {1:#0.00} kN/m ", m_rd.PRISAVIA.cs_ManW, m_rd.PRISAVIA.CS_VaMW)
                C1_FillTableCell(T, 1, 0, TextInsertion1, Font_Regular, , 4, 1)
                TextInsertion2 = String.Format("2. Maximum shear: M = {0:#0.00} kNm/m & Vmax = {1:#0.00} kN/m ", m_rd.PRISAVIA.cs_ManWMaxIntermShear, m_rd.PRISAVIA.cs_VAMWMaxIntermShear)
                C1_FillTableCell(T, 2, 0, TextInsertion2, Font_Regular, , 4, 1)
                C1_FillTableCell(T, 3, 0, "Unity Factor ", Font_Regular, , 1, 1)
            Else
                TextInsertion1 = String.Format("1. Maximum hogging case: Mmax = {0:#0.00} kNm/m  & V = {1:#0.00} kN/m ", m_rd.PRISAVIA.cs_ManW, m_rd.PRISAVIA.CS_VaMW)
                C1_FillTableCell(T, 1, 0, TextInsertion1, Font_Regular, , 4, 1)
                TextInsertion2 = String.Format("2. Maximum shear case: M = {0:#0.00} kNm/m & Vmax = {1:#0.00} kN/m ", m_rd.PRISAVIA.cs_ManWMaxIntermShear, m_rd.PRISAVIA.cs_VAMWMaxIntermShear)
                C1_FillTableCell(T, 2, 0, TextInsertion2, Font_Regular, , 4, 1)
                C1_FillTableCell(T, 3, 0, "Design unity factor ", Font_Regular, , 1, 1)
            End If
            ' The verdict uses max(ufs_dd1, ufs_dd2) with the same strictly-greater-than-1 failure
            ' rule as the other checks.
            C1_FillTableCell(T, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_dd1, m_rd.PRISAVIA.ufs_dd2), "#0.00"), Font_Regular, , 1, 1)

            If Math.Max(m_rd.PRISAVIA.ufs_dd1, m_rd.PRISAVIA.ufs_dd2) > 1 Then
                C1_FillTableCell(T, 3, 2, "FAIL ", Font_Regular, Color.Red, 1, 2, 1)
            Else
                C1_FillTableCell(T, 3, 2, "PASS ", Font_Regular, Color.Blue, 1, 2, 1)
            End If

            Doc.RenderBlock(T)

        End If

        ' Uplift is reported only for two-span decking with unequal spans, and here the spans are
        ' compared exactly, without the 0.01 tolerance used for the moment location note.
        If m_rd.PRISAVIA.spanType = 2 Then
            If m_rd.PRISAVIA.span1 <> m_rd.PRISAVIA.span2 Then
                C1_Caption3Left(Doc, "Uplift")
                T = C1_FillTable(Doc, "", Font_Caption2, 1, {"30%", "70%"})

                C1_FillTableCell(T, 0, 0, "2. Uplift force ", Font_Regular, , 1, 1)

                ' Only a negative cs_RcUP counts as uplift. A value of zero or above prints
                ' "None".
                If m_rd.PRISAVIA.cs_RcUP < 0 Then
                    C1_FillTableCell(T, 0, 1, Format(m_rd.PRISAVIA.cs_RcUP, "#0.00"), Font_Regular, , 1, 1)
                Else
                    C1_FillTableCell(T, 0, 1, "None ", Font_Regular, Color.Black, 0, 1, 1)
                End If

                Doc.RenderBlock(T)
            End If
        End If

        C1_Caption3Left(Doc, "Support Interaction Check at Serviceability Limit State (BS EN 1993-1-3 Clause 7.2)")

        ' Support interaction applies only to multi-span decking. A single span skips this table,
        ' leaving only the caption.
        If nospans <> 1 Then
            T = C1_FillTable(Doc, "", Font_Caption2, 4, {"30%", "20%", "50%"})

            C1_FillTableCell(T, 0, 0, "Design unity factor is the worst case of", Font_Regular, , 3, 1)

            ' The divisor is 0.9 * 1.25 = 1.125. For example, ratios summing to 0.9 give 0.9/1.125
            ' = 0.80. The printed result again comes from the stored ufs_i21 and ufs_i2.
            TextInsertion1 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / (0.9 * 1.25) = {4:#0.00}", m_rd.PRISAVIA.cs_VaSLSMaxHog, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManSLS, ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_i21)
            TextInsertion2 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / (0.9 * 1.25)  = {4:#0.00}", m_rd.PRISAVIA.cs_VaSLS, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManSLSMaxReact, ProjectManager.DefaultASNZSCodeData.PSF.ANZsf_phi_cs * m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_i2)
            C1_FillTableCell(T, 1, 0, "1. Maximum hogging: " & vbCrLf & TextInsertion1, Font_Regular, , 4, 1)
            C1_FillTableCell(T, 2, 0, "2. Maximum reaction: " & vbCrLf & TextInsertion2, Font_Regular, , 4, 1)

            If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NewZeland_F_D Then
                C1_FillTableCell(T, 3, 0, "Unity Factor ", Font_Regular, , 1, 1)
            Else
                C1_FillTableCell(T, 3, 0, "Design unity factor ", Font_Regular, , 1, 1)
            End If

            C1_FillTableCell(T, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_i21, m_rd.PRISAVIA.ufs_i2), "#0.00"), Font_Regular, , 1, 1)

            If Math.Max(m_rd.PRISAVIA.ufs_i21, m_rd.PRISAVIA.ufs_i2) > 1 Then
                C1_FillTableCell(T, 3, 2, "FAIL ", Font_Regular, Color.Red, 1, 2, 1)
            Else
                C1_FillTableCell(T, 3, 2, "PASS ", Font_Regular, Color.Blue, 1, 2, 1)
            End If

            Doc.RenderBlock(T)
        End If

    End Sub

    ''' <summary>
    ''' Lists the allowable deflection limits, compares the self-weight deflection with the critical
    ''' value, and adds the construction-stage ponding comparison only when that first comparison is
    ''' not met.
    ''' </summary>
    Private Sub csPrntDeflectionCheck(ByVal Doc As C1PrintDocument)
        Dim T As New RenderTable(Doc)
        Dim compText As String

        C1_Caption2(Doc, "Deflection", False)

        T = C1_FillTable(Doc, "", Font_Caption2, 4, {"50%", "50%"})

        C1_FillTableCell(T, 0, 0, "Allowable deflection is the lesser of", Font_Regular, , 2, 1)

        C1_FillTableCell(T, 1, 0, "1) Effective span / deflection limit without ponding ", Font_Regular, , 1, 1)
        ' deck_leff is converted from metres to millimetres before being divided by the limit
        ' ratio. For example, 3.0 m with a ratio of 180 gives 3000/180 = 16.67 mm.
        C1_FillTableCell(T, 1, 1, Format((m_rd.PRISAVIA.deck_leff * 1000) / m_rd.PRISAVIA.lLoad_cdLnP, "#0.00 mm"), Font_Regular, , 1, 1)

        C1_FillTableCell(T, 2, 0, "2) Deflection limit without ponding, absolute maximum value ", Font_Regular, , 1, 1)
        C1_FillTableCell(T, 2, 1, Format(m_rd.PRISAVIA.lLoad_cdLAnP, "#0.00 mm"), Font_Regular, , 1, 1)

        C1_FillTableCell(T, 3, 0, "3) Slab depth / 10 ", Font_Regular, , 1, 1)
        ' Slab depth divided by 10 is printed as millimetres. For example, slab_h 130 gives 13.00
        ' mm.
        C1_FillTableCell(T, 3, 1, Format(m_rd.PRISAVIA.slab_h / 10, "#0.00 mm"), Font_Regular, , 1, 1)

        Doc.RenderBlock(T)

        T = C1_FillTable(Doc, "", Font_Caption2, 2, {"30%", "20%", "50%"})

        If m_rd.PRISAVIA.spanType = 2 Then
            If m_rd.PRISAVIA.span1 <> m_rd.PRISAVIA.span2 Then
                C1_FillTableCell(T, 0, 0, "Max deflection is at " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00 m") & " from support in longer span.", Font_Regular, , 3, 1)
            End If
        End If

        ' The test is strict, so a deflection equal to the critical value takes the " > " text and
        ' the CONSIDER PONDING verdict.
        If m_rd.PRISAVIA.cs_def1 < m_rd.PRISAVIA.lLoad_cdLnPcrit Then
            compText = " <= "
        Else
            compText = " > "
        End If

        C1_FillTableCell(T, 1, 0, String.Format("Max self weight deflection = {0:#0.00}mm {1} {2:#0.00}mm", m_rd.PRISAVIA.cs_def1, compText, m_rd.PRISAVIA.lLoad_cdLnPcrit), Font_Regular, , 2, 1)

        ' The same strict comparison is repeated so that the symbol and the verdict always agree.
        If m_rd.PRISAVIA.cs_def1 < m_rd.PRISAVIA.lLoad_cdLnPcrit Then
            C1_FillTableCell(T, 1, 2, "SATISFACTORY", Font_Regular, Color.Blue, 1, 2, 1)
        Else
            C1_FillTableCell(T, 1, 2, "CONSIDER PONDING", Font_Regular, Color.Red, 1, 2, 1)
        End If

        Doc.RenderBlock(T)

        ' The ponding table follows whenever the verdict above is CONSIDER PONDING.
        If m_rd.PRISAVIA.cs_def1 >= m_rd.PRISAVIA.lLoad_cdLnPcrit Then
            ' The ponding table uses the construction-stage limits lLoad_cdL and lLoad_cdLA and
            ' compares cs_def, not cs_def1, against lLoad_cdLPcrit.
            T = C1_FillTable(Doc, "", Font_Caption2, 4, {"50%", "20%", "30%"})

            C1_FillTableCell(T, 0, 0, "Allowable deflection including ponding is the lesser of", Font_Regular, , 2, 1)

            C1_FillTableCell(T, 1, 0, "1) Effective span / construction stage deflection limit ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 1, 1, Format((m_rd.PRISAVIA.deck_leff * 1000) / m_rd.PRISAVIA.lLoad_cdL, "#0.00 mm"), Font_Regular, , 1, 1)

            C1_FillTableCell(T, 2, 0, "2) Construction stage deflection limit, absolute maximum value ", Font_Regular, , 1, 1)
            C1_FillTableCell(T, 2, 1, Format(m_rd.PRISAVIA.lLoad_cdLA, "#0.00 mm"), Font_Regular, , 1, 1)

            ' As above, equal values fall to the ">" branch and give UNSATISFACTORY.
            If (m_rd.PRISAVIA.cs_def < m_rd.PRISAVIA.lLoad_cdLPcrit) Then
                compText = "<"
            Else
                compText = ">"
            End If

            C1_FillTableCell(T, 3, 0, String.Format("Max self weight deflection = {0:#0.00}mm {1} {2:#0.00}mm", m_rd.PRISAVIA.cs_def, compText, m_rd.PRISAVIA.lLoad_cdLPcrit), Font_Regular, , 2, 1)

            If m_rd.PRISAVIA.cs_def < m_rd.PRISAVIA.lLoad_cdLPcrit Then
                C1_FillTableCell(T, 3, 2, "SATISFACTORY", Font_Regular, Color.Blue, 1, 2, 1)
            Else
                C1_FillTableCell(T, 3, 2, "UNSATISFACTORY", Font_Regular, Color.Red, 1, 2, 1)
            End If

            Doc.RenderBlock(T)
        End If


    End Sub

    ''' <summary>
    ''' Writes the Normal Stage heading and then each normal-stage section in a fixed order. That
    ''' order is the order in which they appear in the document.
    ''' </summary>
    Private Sub Eurocodes_NorStage_melneNia(ByVal Doc As C1PrintDocument)
        C1_Caption1(Doc, "Normal Stage")

        ' # Span
        nsPrntSpanData(Doc)

        ' # Loading
        nsPrntLoadingsData(Doc)

        ' # Shear Resistance Check
        nsPrntShearResistanceCheck(Doc)

        ' # Bending Resistance check
        nsPrntBendingResistanceCheck(Doc)

        'Fire Resistance Check
        nsPrntFireResistanceCheck(Doc)

        'deflection check
        nsPrntDeflectionCheck(Doc)

        nsDynamicSensitivityCheck(Doc)

    End Sub

    ''' <summary>
    ''' Shows a single row with the effective composite span slab_Leff in metres, which is distinct
    ''' from the deck effective span deck_leff used by the construction-stage deflection limits.
    ''' </summary>
    Private Sub nsPrntSpanData(ByVal Doc As C1PrintDocument)
        Dim T As New RenderTable(Doc)

        C1_Caption2(Doc, "Span", False)

        T = C1_FillTable(Doc, "", Font_Caption2, 1, {"30%", "70%"})

        C1_FillTableCell(T, 0, 0, "The effective composite span is ", Font_Regular, , 1, 1)
        C1_FillTableCell(T, 0, 1, Format(m_rd.PRISAVIA.slab_Leff, "#0.00 m"), Font_Regular, , 1, 1)

        Doc.RenderBlock(T)

    End Sub

End Class
