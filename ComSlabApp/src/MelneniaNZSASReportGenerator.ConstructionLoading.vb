' Builds the construction-stage part of a composite slab report, plus a warning for high
' concentrated loads, in a C1PrintDocument. All values are read from the calculation results in
' m_rd.PRISAVIA. The warning reads flag arrays from the load getters, turns flagged positions into
' numbers through GetLoadIndexesAsOnReport and lists them in a single-column table.
' Eurocodes_ConStage_melneNia writes a caption, then calls the loadings, effective span, shear,
' bending, combined effects and deflection printers in that fixed order. Each printer fills a
' RenderTable by row and column and calls Doc.RenderBlock, so the report follows the call order.
' The shared nospans field is set by both the loadings and the shear printers.
Imports C1.C1PrintDocument
Imports PRISAVIA.PRISAVIA_DLL
Imports NetDxf
Imports netDxf.Entities
Imports netDxf.Tables

Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

    Private Sub CheckHighConcentratedLoad(Doc As C1.C1PrintDocument.C1PrintDocument)
        ' A required transverse bar area of zero means the limit was not exceeded, so no warning
        ' table is written at all.
        If m_rd.PRISAVIA.bar_Area_transv_reinf_concentr_load = 0 Then Exit Sub

        ' These arrays are passed to the getters below. The DLS arrays start empty, so when a
        ' getter is skipped, the Skip/Take slicing later yields empty arrays and no row is
        ' printed.
        Dim activeMemberLimit(), PerpValue(), PerpStart(), PerpEnd(), ParaStart(), ParaEnd() As Single
        Dim LoadName() As String
        Dim deadDLSPerp() As Single = {}, liveDLSPerp() As Single = {}, deadDLSParallel() As Single = {}, liveDLSParallel() As Single = {}

        ' The perpendicular getter is only called when NUMALR is above zero, which is taken here
        ' to mean such loads exist.
        If m_rd.PRISAVIA.NUMALR > 0 Then
            m_rd.PRISAVIA.getPerpendicularLoad(activeMemberLimit, LoadName, PerpStart, PerpEnd, PerpValue, deadDLSPerp, liveDLSPerp)
        End If

        ' The parallel getter receives the same member limit, name and start/end arrays as the
        ' perpendicular call. paraDist starts as Nothing and is not read afterwards in this
        ' method.
        If m_rd.PRISAVIA.NUMALL > 0 Then
            Dim paraDist As List(Of Single) = Nothing
            m_rd.PRISAVIA.getParallelLoad(activeMemberLimit, LoadName, PerpStart, PerpEnd, ParaStart, ParaEnd, paraDist, deadDLSParallel, liveDLSParallel)
        End If


        'Get all perpendicular load indexes
        Dim perpDeadIndexes = deadDLSPerp.Skip(1).Take(deadDLSPerp.Length).ToArray
        ' Skip(1) drops the first element, and the rest is read in dead/live pairs. Take(Length)
        ' only caps the count and never removes anything.
        Dim perpLiveIndexes = liveDLSPerp.Skip(1).Take(liveDLSPerp.Length).ToArray
        ' Each flag of -1 becomes one printed load number. See GetLoadIndexesAsOnReport for how
        ' positions map to numbers.
        Dim deadLoadIndexesPerp = GetLoadIndexesAsOnReport(perpDeadIndexes, True)
        Dim liveLoadIndexesPerp = GetLoadIndexesAsOnReport(perpDeadIndexes, False)

        'Get all parallel load indexes
        Dim ParaDeadIndexes = deadDLSParallel.Skip(1).Take(ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2).ToArray
        Dim ParaLiveIndexes = liveDLSParallel.Skip(1).Take(ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2).ToArray
        Dim deadLoadIndexesParallel = GetLoadIndexesAsOnReport(ParaDeadIndexes, True)
        Dim liveLoadIndexesParallel = GetLoadIndexesAsOnReport(ParaDeadIndexes, False)

        'Get all point load indexes
        Dim pointDeadIndexes = deadDLSParallel.Skip(ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2 + 1).Take(deadDLSParallel.Length - ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2 - 1).ToArray
        Dim pointLiveIndexes = liveDLSParallel.Skip(ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2 + 1).Take(liveDLSParallel.Length - ComSlabController.ProjectManager.Project.Loading.ParallelLoads.Count * 2 - 1).ToArray
        Dim deadLoadIndexesPoints = GetLoadIndexesAsOnReport(pointDeadIndexes, True)
        Dim liveLoadIndexesPoints = GetLoadIndexesAsOnReport(pointDeadIndexes, False)

        'Combine the load indexes of each kind
        Dim PerpLoadIndexes = deadLoadIndexesPerp.Union(liveLoadIndexesPerp).ToList
        Dim pointLoadIndexes = deadLoadIndexesPoints.Union(liveLoadIndexesPoints).ToList
        Dim ParallelLoadIndexes = deadLoadIndexesParallel.Union(liveLoadIndexesParallel).ToList

        ' Row 0 holds the introductory sentence, and the category rows follow it.
        Dim table = C1_FillTable(Doc, "WARNING: High Concentrated Loads", Font_Caption2, 30, {"100%"})
        C1_FillTableCell(table, 0, 0, "The requirements of AS/NZS 2327 Clause 2.4.3 are exceeded for the following loads:", Font_Regular, AlignHorzEnum.Left, 1, 1)

        ' k advances only for categories that have flagged loads, so empty categories leave no
        ' blank row. The reinforcement line always comes last.
        Dim k = 0
        If PerpLoadIndexes.Count > 0 Then
            k += 1
            Dim loadIndexList = String.Join(",", PerpLoadIndexes.ToArray())
            C1_FillTableCell(table, k, 0, "Perpendicular loads: " & loadIndexList, Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        If ParallelLoadIndexes.Count > 0 Then
            k += 1
            Dim loadIndexList = String.Join(",", ParallelLoadIndexes.ToArray())
            C1_FillTableCell(table, k, 0, "Parallel loads: " & loadIndexList, Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        If pointLoadIndexes.Count > 0 Then
            k += 1
            Dim loadIndexList = String.Join(",", pointLoadIndexes.ToArray())
            C1_FillTableCell(table, k, 0, "Point loads: " & loadIndexList, Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        k += 1
        ' The area is shown with two decimals. For example, 0 is never printed here, because of
        ' the early exit above.
        C1_FillTableCell(table, k, 0, $"Recommended minimum transverse reinforcement is {m_rd.PRISAVIA.bar_Area_transv_reinf_concentr_load:0.00} mm².", Font_Regular, AlignHorzEnum.Left, 1, 1)

        Doc.RenderBlock(table)
    End Sub

    'Perpendicular, parallel, point
    Private Function GetLoadIndexesAsOnGUI(flags As Single(), dead As Boolean) As List(Of Integer)
        ' Dead flags sit at even positions and live flags at odd ones. Dead positions map through
        ' Round(i/2) and live positions through Ceiling(i/2). Example: dead i=4 gives 2, and live
        ' i=3 gives 2. The Double results are converted to Integer when added.
        Dim ListOfIndexes As New List(Of Integer)

        ' A Nothing array gives an empty list rather than an exception.
        If IsNothing(flags) Then Return ListOfIndexes

        Dim startNumber As Integer = 0
        If dead = False Then
            startNumber = 1
        End If

        For i As Integer = startNumber To flags.Length - 1 Step 2
            If flags(i) = -1 Then
                If dead = False Then
                    ListOfIndexes.Add(Math.Ceiling(i / 2))
                End If
                If dead = True Then
                    ListOfIndexes.Add(Math.Round(i / 2))
                End If
            End If
        Next

        Return ListOfIndexes
    End Function

    'Perpendicular, parallel, point
    Private Function GetLoadIndexesAsOnReport(flags As Single(), dead As Boolean) As List(Of Integer)
        ' Unlike the GUI variant, this reports the 1-based array position of the flag. Example:
        ' flags {0,-1,0,0,-1}: dead checks positions 0, 2 and 4 and adds 5, while live checks
        ' positions 1 and 3 and adds 2.
        Dim ListOfIndexes As New List(Of Integer)

        If IsNothing(flags) Then Return ListOfIndexes

        Dim startNumber As Integer = 0
        If dead = False Then
            startNumber = 1
        End If

        For i As Integer = startNumber To flags.Length - 1 Step 2
            If flags(i) = -1 Then
                ListOfIndexes.Add(i + 1)
            End If
        Next

        Return ListOfIndexes
    End Function

    ''' <summary>
    ''' The section caption comes first, then each check table in the order below, because each
    ''' printer renders straight into Doc.
    ''' </summary>
    Private Sub Eurocodes_ConStage_melneNia(Doc As C1.C1PrintDocument.C1PrintDocument)
        C1_Caption1(Doc, "Construction Stage")
        csPrntLoadingsData(Doc)
        csPrntEffectiveSpanData(Doc)

        csPrntShearResistanceCheck(Doc)
        csPrntBendingCheck(Doc)

        csPrntCombinedEffectsCheck(Doc)

        csPrntDeflectionCheck(Doc)

    End Sub


#Region "CONSTRUCTION STAGE"

    Private Sub csPrntLoadingsData(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim rpt As New C1.C1PrintDocument.RenderTable(Doc)
        Dim eff_span As Single
        ' The total span is shared equally over deck_Prop + 1 bays. nospans multiplies that bay
        ' count by spanType, for example (1 + 1) * 2 = 4.
        eff_span = m_rd.PRISAVIA.span / (m_rd.PRISAVIA.deck_Prop + 1) 'effective span
        'no of spans
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType
        ' Loadings data
        Dim nrows = 7
        ' The ponding value decides whether the extra ponding row is printed further down.
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then 'ponding is on for PROF..
            nrows = 8
        End If
        nrows = 8
        ' Eight rows fit the header, three fixed load rows, the ponding slot, the total and two
        ' construction live load rows.
        OutputBase.C1_FillTable(Doc, rpt, nrows, {"40%", "30%", "30%"})
        OutputBase.C1_FillTableCell(rpt, 0, 0, "Loadings", Font_Caption2, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 0, 1, "@ SLS (kN/m²)", Font_Caption2, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 0, 2, "@ ULS (kN/m²)", Font_Caption2, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 1, 0, "Self weight of decking", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The SLS column is unfactored. The ULS column multiplies the same value by the partial
        ' factor from the calculation object.
        OutputBase.C1_FillTableCell(rpt, 1, 1, Format(m_rd.PRISAVIA.lLoad_dld, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 1, 2, Format(m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_dld, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 2, 0, "Self weight of concrete slab (wet)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The wet slab row excludes the ponding share, which has its own row. Example: dlcW 3.00
        ' and dlcp 0.40 show 2.60 here and 0.40 on the ponding row.
        OutputBase.C1_FillTableCell(rpt, 2, 1, Format(m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 2, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp), "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 3, 0, "Reinforcement", Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 3, 1, Format(m_rd.PRISAVIA.lLoad_reinft, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, 3, 2, Format(m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_reinft, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Row 4 is reserved for ponding. The total row is always placed at row 5, so row 4 stays
        ' empty when there is no ponding.
        Dim currow = 4
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then
            OutputBase.C1_FillTableCell(rpt, currow, 0, "Additional slab weight due to ponding ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Dim TSLsls, TSLuls As Single
        ' The ponding term is subtracted and added back, so the SLS total equals decking + dlcW +
        ' reinforcement. Example: 0.15 + 3.00 + 0.20 = 3.35.
        TSLsls = m_rd.PRISAVIA.lLoad_dld + (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp) + m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.lLoad_dlcp
        ' In the ULS total, gamma_G multiplies the decking and reinforcement, while gamma_Q
        ' multiplies the wet concrete and the ponding parts, matching the per-row ULS values
        ' above.
        TSLuls = m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.Europsf_gamma_Q * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp) + m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_dlcp
        currow += 1
        C1_FillTableCell(rpt, currow, 0, "Total weight of slab ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 1, Format(TSLsls, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 2, Format(TSLuls, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        currow += 1
        C1_FillTableCell(rpt, currow, 0, "Construction live load ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_ilc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        currow += 1
        C1_FillTableCell(rpt, currow, 0, "Construction live load patch ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, currow, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_ilc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        Doc.RenderBlock(rpt)
    End Sub

    Private Sub csPrntEffectiveSpanData(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim rpt As New C1.C1PrintDocument.RenderTable(Doc)
        ' The new RenderTable is replaced by a titled 6-row, 2-column table from C1_FillTable.
        rpt = OutputBase.C1_FillTable(Doc, "Effective Span of Deck", Font_Caption2, 6, {"40%", "60%"})
        ' The note is only passed to Doc for two-span decks whose spans differ by at least 0.01.
        ' It is passed before this table is rendered.
        If m_rd.PRISAVIA.spanType = 2 AndAlso Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) >= 0.01 Then
            OutputBase.C1_Regular(Doc, "Note: Critical span is longer span", False, False)
        End If

        C1_FillTableCell(rpt, 0, 0, "Effective span Le, is the smaller of ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, 1, 0, "  1) c/c of supports ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rpt, 1, 1, "= " & Format(m_rd.PRISAVIA.span, "#0.00 m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' When typeofdeck is 0, the second limit adds the bearing width (divided by 1000) to the
        ' clear span. Otherwise it adds the deck depth. Example: a clear span of 3.00 plus
        ' 100/1000 prints 3.10 m. The "#.00" format omits the leading zero for results below 1.
        If m_rd.PRISAVIA.typeofdeck = 0 Then 'melnenia
            C1_FillTableCell(rpt, 2, 0, "  2) clear span + bearing width ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rpt, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & " + " & m_rd.PRISAVIA.deck_bearingW & " / 1000", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rpt, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_bearingW / 1000, "#.00 m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else 'NOT melnenia
            C1_FillTableCell(rpt, 2, 0, "  2) clear span + deck depth ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rpt, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & "  +  " & Format(m_rd.PRISAVIA.deck_h, "#.0 ") & "/ 1000 ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rpt, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_h / 1000, "#.00 m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        C1_FillTableCell(rpt, 4, 0, "  Therefore Le ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The printed Le is deck_leff as supplied by the calculation, not a minimum computed in
        ' this method.
        C1_FillTableCell(rpt, 4, 1, "= " & Format(m_rd.PRISAVIA.deck_leff, "#0.00 m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        Doc.RenderBlock(rpt)
    End Sub

    Private Sub csPrntShearResistanceCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim rpt As New C1.C1PrintDocument.RenderTable(Doc)
        OutputBase.C1_Caption2(Doc, "Shear Resistance Check (AS/NZS 4600:2018 Clause 3.3.4 and 3.3.6.2)", False)
        ' There are five columns: label, value, "Unity Factor" caption, factor and PASS/FAIL.
        rpt = OutputBase.C1_FillTable(Doc, "", Font_Caption2, 4, {"30%", "20%", "20%", "10%", "20%"})
        ' nospans is recomputed here with the same formula as in the loadings table, so this check
        ' does not depend on that table having run first.
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType
        Dim currow As Integer = 0
        ' Multi-span decks report the overall maximum shear, while a single span reports cs_Va.
        If nospans > 1 Then
            OutputBase.C1_FillTableCell(rpt, currow, 0, "Applied shear", Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_VaMMaxOverallShear, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            currow += 1
        Else
            OutputBase.C1_FillTableCell(rpt, currow, 0, "Applied shear", Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_Va, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            currow += 1
        End If

        OutputBase.C1_FillTableCell(rpt, currow, 0, "Web shear resistance", Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_Vr, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 2, "Unity Factor ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 3, Format(m_rd.PRISAVIA.ufs_bb, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Only a unity factor strictly above 1 prints a red FAIL. Exactly 1.00 prints a blue PASS.
        If m_rd.PRISAVIA.ufs_bb > 1 Then OutputBase.C1_FillTableCell(rpt, currow, 4, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1) Else OutputBase.C1_FillTableCell(rpt, currow, 4, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
        currow += 1
        ' Multi-span decks take the maximum reaction, while a single span reuses cs_Va as the
        ' reaction.
        If nospans > 1 Then
            OutputBase.C1_FillTableCell(rpt, currow, 0, "Applied reaction", Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_VaWMaxReac, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            currow += 1
        Else
            OutputBase.C1_FillTableCell(rpt, currow, 0, "Applied reaction", Font_Regular, AlignHorzEnum.Left, 1, 1)
            OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_Va, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            currow += 1
        End If
        OutputBase.C1_FillTableCell(rpt, currow, 0, "Web crushing resistance", Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 1, Format(m_rd.PRISAVIA.cs_Pw, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 2, "Unity Factor ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        OutputBase.C1_FillTableCell(rpt, currow, 3, Format(m_rd.PRISAVIA.ufs_cc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Web crushing uses the same rule as web shear: above 1 is FAIL, otherwise PASS.
        If m_rd.PRISAVIA.ufs_cc > 1 Then OutputBase.C1_FillTableCell(rpt, currow, 4, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1) Else OutputBase.C1_FillTableCell(rpt, currow, 4, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)

        Doc.RenderBlock(rpt)
    End Sub

#End Region


End Class
