' Renders the normal-stage section of the report into a C1PrintDocument. It reads results already
' held in m_rd.PRISAVIA and only formats them, apart from the load sums, factor products and a
' Math.Min. nsPrntLoadingsData writes one table of loads at SLS and factored ULS.
' nsPrntShearResistanceCheck writes up to three blocks in a fixed order: the shear bond table
' (only when deck_LongShearMeth is 1), then vertical shear, then punching shear. Each block is a
' table passed to Doc.RenderBlock. Captions, labels and optional rows vary with
' MelneNiaResourcesManager.Client and ProjectManager.CurrentLocal.Name.
Imports ComSlabRes
Imports ComSlabController

Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

#Region "Fucntions"

    ''' <summary>
    ''' load information
    ''' </summary>
    Private Sub nsPrntLoadingsData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim tb2 As New C1.C1PrintDocument.RenderTable(Doc)
        ' Six rows over three columns: row 0 is the header, rows 1 to 4 are dead, imposed,
        ' superimposed and total, and row 5 is the closing note.
        C1_FillTable(Doc, tb2, 6, {"40%", "30%", "30%"})
        C1_FillTableCell(tb2, 0, 0, "Loadings", Font_Caption2, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tb2, 0, 1, "@ SLS (kN/m²)", Font_Caption2, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tb2, 0, 2, "@ ULS (kN/m²)", Font_Caption2, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tb2, 1, 0, "Dead (Profile, concrete, reinforcement) ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tb2, 1, 1, Format(m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' The ULS value is the SLS sum of the three dead components times Europsf_gamma_G, e.g.
        ' (2.00 + 0.50 + 0.10) * 1.2 = 3.12.
        C1_FillTableCell(tb2, 1, 2, Format((m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tb2, 2, 0, "Imposed ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tb2, 2, 1, Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' Imposed loads take Europsf_gamma_Q instead of the dead-load factor, e.g. (2.50 + 0.50) *
        ' 1.5 = 4.50.
        C1_FillTableCell(tb2, 2, 2, Format((m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) * m_rd.PRISAVIA.Europsf_gamma_Q, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)


        ' Only the label wording depends on the client; the values in this row are the same for
        ' every client.
        If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NZAB2 Then
            C1_FillTableCell(tb2, 3, 0, "Superimposed (Ceiling, services, screed, finishes) ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(tb2, 3, 0, "Superimp (Ceiling, services, screed, finishes) ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        End If
        C1_FillTableCell(tb2, 3, 1, Format(m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' Superimposed loads are factored with Europsf_gamma_G, the same factor as the dead loads
        ' in row 1.
        C1_FillTableCell(tb2, 3, 2, Format((m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tb2, 4, 0, "Total ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' The SLS total is the plain sum of all eight load components from rows 1 to 3.
        C1_FillTableCell(tb2, 4, 1, Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp + m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' The ULS total recomputes each group with its own factor, so it equals the unrounded sum
        ' of rows 1 to 3, e.g. 3.12 + 4.50 + 1.00 * 1.2 = 8.82. Because each cell is rounded
        ' separately, the printed total can differ by 0.01 from the sum of the printed rows.
        C1_FillTableCell(tb2, 4, 2, Format((m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) * m_rd.PRISAVIA.Europsf_gamma_Q + _
                                           (m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft) * m_rd.PRISAVIA.Europsf_gamma_G + _
                                           (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)


        ' This note spans all three columns of the last row.
        C1_FillTableCell(tb2, 5, 0, "All line and point described above in 'Loading Details' are applied at the Normal stage", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 3, 1)

        Doc.RenderBlock(tb2)
    End Sub

    ''' <summary>
    ''' print shear resistance check
    ''' </summary>
    Private Sub nsPrntShearResistanceCheck(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim tb1 As New C1.C1PrintDocument.RenderTable(Doc)

        Dim cpString As String
        C1_Caption2(Doc, "Shear Resistance Check", False)

        ' pd appears only in the printed bond expression. It defaults to VertShear_dp, but for a
        ' 225 deck it is slab_h minus 105, e.g. slab_h 300 gives pd 195.
        Dim pd As Single = m_rd.PRISAVIA.VertShear_dp
        If m_rd.PRISAVIA.deck_h = 225 Then
            pd = m_rd.PRISAVIA.slab_h - 105.0!
        End If

        'long shear
        If m_rd.PRISAVIA.deck_LongShearMeth = 1 Then
            ' The four rows of this table are shear span, applied bond shear, bond resistance and
            ' unity factor.
            C1_Caption2(Doc, "Shear Bond (AS/NZS 2327, Appendix D)", False)
            tb1 = C1_FillTable(Doc, "", Font_Caption2, 4, {"30%", "20%", "50%"})
            C1_FillTableCell(tb1, 0, 0, "Shear span ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, 0, 1, Format(m_rd.PRISAVIA.ns_Lv, "#0.00 m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, 1, 0, "Applied bond shear ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, 1, 1, Format(m_rd.PRISAVIA.ns_Vas, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            Dim s As String
            ' The string only echoes the inputs, including the literal 0.63, next to the result
            ' ns_VS. Nothing in the expression is evaluated here, so changing the text does not
            ' change the check.
            s = String.Format("({1:#0.00} * 1000 * {0:#0.00}) * [{2:#0.00} * {3:#0.00}/(1000 * [{4:#0.00} * 1000]) + {5:#0.00}] / 1000 + {6:#0.00})/1000 = {7:#0.00} kN/m", _
               pd, 0.63, m_rd.PRISAVIA.deck_Mr, m_rd.PRISAVIA.deck_ap, m_rd.PRISAVIA.ns_Lv, m_rd.PRISAVIA.deck_Kr, m_rd.PRISAVIA.NS_P_pbRd, m_rd.PRISAVIA.ns_VS)
            ' For a 225 deck the printed expression shows deck_ape in place of deck_ap. Every
            ' other argument stays the same.
            If m_rd.PRISAVIA.deck_h = 225 Then
                s = String.Format("({1:#0.00} * 1000 * {0:#0.00}) * [{2:#0.00} * {3:#0.00}/(1000 * [{4:#0.00} * 1000]) + {5:#0.00}] / 1000 + {6:#0.00})/1000 = {7:#0.00} kN/m", _
                pd, 0.63, m_rd.PRISAVIA.deck_Mr, m_rd.PRISAVIA.deck_ape, m_rd.PRISAVIA.ns_Lv, m_rd.PRISAVIA.deck_Kr, m_rd.PRISAVIA.NS_P_pbRd, m_rd.PRISAVIA.ns_VS)
            End If
            ' A NaN bond resistance is shown as N/A instead of a formula ending in NaN.
            If Not Single.IsNaN(m_rd.PRISAVIA.ns_VS) Then
                C1_FillTableCell(tb1, 2, 0, "Bond resistance = " & s, Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)
            Else
                C1_FillTableCell(tb1, 2, 0, "Bond resistance = N/A", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)
            End If
            Dim ss As String
            ' A unity factor of exactly 1 is labelled " < 1" because the test is <= 1. This suffix
            ' is used only in the non-NaN branch below.
            If Not Single.IsNaN(m_rd.PRISAVIA.ufs_gg) AndAlso m_rd.PRISAVIA.ufs_gg <= 1 Then
                ss = " < 1"
            Else
                ss = " > 1"
            End If
            If Not Single.IsNaN(m_rd.PRISAVIA.ufs_gg) Then
                cpString = String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & ss, m_rd.PRISAVIA.ns_Vas, m_rd.PRISAVIA.ns_VS, m_rd.PRISAVIA.ufs_gg)
                C1_FillTableCell(tb1, 3, 0, cpString, Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 2, 1)
            Else
                C1_FillTableCell(tb1, 3, 0, "Unity Factor = N/A", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 2, 1)
            End If
            ' Three outcomes: NaN leaves an empty cell, a value up to and including 1 prints PASS
            ' in blue, and anything larger prints FAIL in red.
            If Single.IsNaN(m_rd.PRISAVIA.ufs_gg) Then
                C1_FillTableCell(tb1, 3, 2, "", Font_Regular, Color.Blue, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            ElseIf m_rd.PRISAVIA.ufs_gg <= 1 Then
                C1_FillTableCell(tb1, 3, 2, "PASS", Font_Regular, Color.Blue, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
            Else
                C1_FillTableCell(tb1, 3, 2, "FAIL", Font_Regular, Color.Red, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
            End If

            ' The bond table is rendered only inside this branch, so the vertical shear block
            ' follows directly when the method is not 1.
            Doc.RenderBlock(tb1)
        End If

        'vertical shear
        cpString = "AS/NZS 2327 Clause 2.7.4 "
        ' The location names are matched as exact strings. Any other name leaves only the AS/NZS
        ' 2327 clause in the caption.
        If ProjectManager.CurrentLocal.Name = "New Zealand" Then
            cpString = cpString & "& NZS 3101 Clause 9.3.9.3.4"
        ElseIf ProjectManager.CurrentLocal.Name = "Australia" Then
            cpString = cpString & "& AS 3600 Clauses 8.2.4.1 & 8.2.4.3"
        End If
        C1_Caption2(Doc, String.Format("Vertical Shear ({0})", cpString), False)

        ' The Dutch model needs seven rows for its three resistance breakdowns plus the total.
        ' Otherwise four rows hold the applied shear, the diaphragm, the optional resistance row
        ' and the unity factor.
        If m_rd.PRISAVIA.VertShear_DutchModel Then
            tb1 = C1_FillTable(Doc, "", Font_Caption2, 7, {"45%", "20%", "35%"})
        Else
            tb1 = C1_FillTable(Doc, "", Font_Caption2, 4, {"45%", "20%", "35%"})
        End If

        C1_FillTableCell(tb1, 0, 0, "Maximum applied shear ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tb1, 0, 1, Format(m_rd.PRISAVIA.ns_Va, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        ' For the BWIC client row 1 is left empty instead of being removed, so the later row
        ' indices do not shift.
        If MelneNiaResourcesManager.Client <> SciMelneNiaUIClient.BWIC Then
            C1_FillTableCell(tb1, 1, 0, "Shear resistance of end diaphragm", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, 1, 1, Format(m_rd.PRISAVIA.deck_Pw, "#0.00 kN/m   ***test value"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        End If

        ' div holds the index of the last row filled so far. It starts at 1 for the diaphragm row
        ' and becomes 5 once the Dutch model has filled rows 2 to 5.
        Dim div As Short = 1
        If m_rd.PRISAVIA.VertShear_DutchModel Then
            Dim s1 As String
            s1 = String.Format("1. ({0:#0.00} * {1:#0.00} * {2:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_nu_min, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp)
            Dim s2 As String
            s2 = String.Format("2. ({0:#0.00} * {1:#0.00} * (100 * {2:#0.00} * {3:#0.00})^1/3) * {4:#0.00} * {5:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_C_Rdc, m_rd.PRISAVIA.VertShear_k, m_rd.PRISAVIA.VertShear_rho_l, m_rd.PRISAVIA.slab_fck, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp)
            ' VertShear_V_Rdc is divided by 1000 before it is printed with the kN/m unit. The two
            ' numbered lines only show inputs, and the code does not compare them.
            C1_FillTableCell(tb1, 2, 0, "Vertical shear resistance in the troughs is the greater of:" & vbCrLf & s1 & vbCrLf & s2 & vbCrLf & _
                             "= " & Format(m_rd.PRISAVIA.VertShear_V_Rdc / 1000, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)

            ' The same two-line layout is repeated with the _mesh inputs for the section above the
            ' ribs. slab_fck is shared by both sections.
            s1 = String.Format("1. ({0:#0.00} * {1:#0.00} * {2:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_nu_min_mesh, m_rd.PRISAVIA.VertShear_bw_mesh, m_rd.PRISAVIA.VertShear_dp_mesh)
            s2 = String.Format("2. ({0:#0.00} * {1:#0.00} * (100 * {2:#0.00} * {3:#0.00})^1/3) * {4:#0.00} * {5:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_C_Rdc_mesh, m_rd.PRISAVIA.VertShear_k_mesh, m_rd.PRISAVIA.VertShear_rho_l_mesh, m_rd.PRISAVIA.slab_fck, m_rd.PRISAVIA.VertShear_bw_mesh, m_rd.PRISAVIA.VertShear_dp_mesh)
            C1_FillTableCell(tb1, 3, 0, "Vertical shear resistance above the ribs is the greater of:" & vbCrLf & s1 & vbCrLf & s2 & vbCrLf & _
                                 "= " & Format(m_rd.PRISAVIA.VertShear_V_Rdc_mesh / 1000, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)

            Dim x As String
            x = String.Format("(1000 / {0:#0.00}) * 2 *{1:#0.00} * Cos({2:#0.00}) / 1000", m_rd.PRISAVIA.deck_wtr, m_rd.PRISAVIA.VertShear_Vlu, m_rd.PRISAVIA.VertShear_a)
            C1_FillTableCell(tb1, 4, 0, "Vertical shear resistance of the decking is:" & vbCrLf & x & _
                                        "= " & Format(m_rd.PRISAVIA.VertShear_VRd_p / 1000, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)
            ' ns_Vr is printed without division, unlike the three resistances above it.
            C1_FillTableCell(tb1, 5, 0, "Total vertical shear resistance is:= " & Format(m_rd.PRISAVIA.ns_Vr, "#0.00 kN/m"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 4, 1)
            div = 5
        Else

        End If
        ' For NZAB2 the resistance row goes directly after div. The non-Dutch case uses row 2, and
        ' the Dutch case uses row 6.
        If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NZAB2 Then
            div += 1
            C1_FillTableCell(tb1, div, 0, "Vertical shear resistance", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, div, 1, String.Format("{0:#0.00} kN/m", m_rd.PRISAVIA.ns_Vr), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 2, 1)
        End If

        Dim ssStr As String
        ' ufs_hh has no NaN check here. A NaN fails the <= 1 test, so it prints " > 1" and later
        ' FAIL.
        If m_rd.PRISAVIA.ufs_hh <= 1 Then
            ssStr = " < 1"
        Else
            ssStr = " > 1"
        End If
        ' The Dutch model puts the unity row after div: row 6, or row 7 with NZAB2, which is the
        ' last of the seven rows. Otherwise it is fixed at row 3, and row 2 stays empty unless the
        ' client is NZAB2.
        Dim innt As Integer = CType(IIf(m_rd.PRISAVIA.VertShear_DutchModel, div + 1, 3), Integer)
        C1_FillTableCell(tb1, innt, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & ssStr, m_rd.PRISAVIA.ns_Va, m_rd.PRISAVIA.ns_Vr, m_rd.PRISAVIA.ufs_hh), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 2, 1)
        ' A unity factor of exactly 1 passes.
        If m_rd.PRISAVIA.ufs_hh <= 1 Then
            C1_FillTableCell(tb1, innt, 2, "PASS", Font_Regular, Color.Blue, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
        Else
            C1_FillTableCell(tb1, innt, 2, "FAIL", Font_Regular, Color.Red, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
        End If

        Doc.RenderBlock(tb1)

        'punching shear
        cpString = "AS/NZS 2327 Clause 2.7.5 & "
        If ProjectManager.CurrentLocal.Name = "New Zealand" Then
            cpString = cpString & "NZS 3101 Clause 9.3.9.3.4"
        ElseIf ProjectManager.CurrentLocal.Name = "Australia" Then
            cpString = cpString & "AS 3600 Clauses 8.2.4.1 & 8.2.4.3"
        End If
        C1_Caption2(Doc, String.Format("Punching Shear ({0})", cpString), False)


        ' A punching unity factor of exactly zero means no concentrated loads, so a one-row N/A
        ' table replaces the detail rows.
        If m_rd.PRISAVIA.ufs_pp = 0 Then
            tb1 = C1_FillTable(Doc, "", Font_Caption2, 1, {"100%"})
            C1_FillTableCell(tb1, 0, 0, "N/A - no concentrated loads have been applied", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
        Else
            ' The eight rows are the critical load and the heading at rows 0 and 1. They are
            ' followed by up to three optional rows, then punching load, applied resistance and
            ' unity factor. When the optional rows are skipped, those last three land on rows 2 to
            ' 4 and rows 5 to 7 stay empty.
            tb1 = C1_FillTable(Doc, "", Font_Caption2, 8, {"30%", "20%", "50%"})

            C1_FillTableCell(tb1, 0, 0, "Critical load for punching shear ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, 0, 1, m_rd.PRISAVIA.punch_failLoad, Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)

            ' The areas are held as Object and passed to Format with the mm² pattern as they are.
            Dim Auec As Object = m_rd.PRISAVIA.punch_ShearA_conc
            Dim Auar As Object = m_rd.PRISAVIA.punch_ShearA_control

            C1_FillTableCell(tb1, 1, 0, "At the critical concentrated load: ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 3, 1)
            ' nuInt is the next free row. It starts at 2, below the heading row, and moves down
            ' one row after each filled row.
            Dim nuInt As Object = 2
            ' The condition reduces to "client is not NZAB2, or the location is New Zealand". Only
            ' NZAB2 outside New Zealand skips the area and resistance rows.
            If (MelneNiaResourcesManager.Client = SciMelneNiaUIClient.NZAB2 AndAlso ProjectManager.CurrentLocal.Name = "New Zealand") OrElse MelneNiaResourcesManager.Client <> SciMelneNiaUIClient.NZAB2 Then
                C1_FillTableCell(tb1, nuInt, 0, "Area of perimeter of concentrated load ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tb1, nuInt, 1, Format(Auec, "#0.00 mm²"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                nuInt = nuInt + 1
                C1_FillTableCell(tb1, nuInt, 0, "Area of control perimeter ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tb1, nuInt, 1, Format(Auar, "#0.00 mm²"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                nuInt = nuInt + 1
                C1_FillTableCell(tb1, nuInt, 0, "Punching shear resistance ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                ' The smaller of the two punching resistances governs and is printed.
                C1_FillTableCell(tb1, nuInt, 1, Format(Math.Min(m_rd.PRISAVIA.punch_nu_Rdmax, m_rd.PRISAVIA.punch_nu_Rdc), "#0.00 N/mm²"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
                nuInt = nuInt + 1
            End If
            ' This row and the two after it always follow whichever rows were filled above, so
            ' their indices depend on the branch just taken.
            C1_FillTableCell(tb1, nuInt, 0, "Punching load ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, nuInt, 1, Format(m_rd.PRISAVIA.punch_punchVMax, "#0.00 kN"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            nuInt = nuInt + 1
            C1_FillTableCell(tb1, nuInt, 0, "Applied punching shear resistance ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, nuInt, 1, Format(m_rd.PRISAVIA.punch_punchVdes, "#0.00 kN"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            nuInt = nuInt + 1
            C1_FillTableCell(tb1, nuInt, 0, "Unity Factor ", Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tb1, nuInt, 1, Format(m_rd.PRISAVIA.ufs_pp, "#0.00"), Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Left, 1, 1)

            ' The unity factor passes at 1 or less, and PASS or FAIL fills the third column of the
            ' same row.
            If m_rd.PRISAVIA.ufs_pp <= 1 Then
                C1_FillTableCell(tb1, nuInt, 2, "PASS", Font_Regular, Color.Blue, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
            Else
                C1_FillTableCell(tb1, nuInt, 2, "FAIL", Font_Regular, Color.Red, C1.C1PrintDocument.AlignHorzEnum.Center, 2, 1)
            End If

            nuInt = nuInt + 1
        End If
        ' Whichever table the zero test produced, the N/A table or the detail table, is rendered
        ' here.
        Doc.RenderBlock(tb1)



    End Sub

#End Region
End Class
