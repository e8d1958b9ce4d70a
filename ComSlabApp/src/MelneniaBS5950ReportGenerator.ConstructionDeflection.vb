' Writes parts of a BS 5950 slab design report into a C1PrintDocument: a deflection check, a
' serviceability stress check, and a normal-stage section that opens with loading tables. Each
' printing routine reads values already computed in m_rd.PRISAVIA, fills a RenderTable through
' C1_FillTable and C1_FillTableCell, and calls RenderBlock only after every cell is set. The table
' is added to the document at that point, so cells set afterwards would not appear.
' BS5950_NorStage_melneNia starts a new page and calls the normal-stage printers in a fixed order,
' which is the order the report shows them in. The loading routine uses the class-level row
' counter jj and resets it before each line-load table.
Imports C1.C1PrintDocument
Imports PRISAVIA
Imports PRISAVIA.modGLB
Imports GLib
Imports System.Math

Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator

    ' SERVICEABILITY
    ' DEFLECTION CHECK
    Private Sub csPrntDeflectionCheck(ByVal Doc As C1PrintDocument)

        Dim tb As New RenderTable(Doc)
        Dim checkstring As String
        Dim value_str As String = ""
        Dim onedec As Boolean = True
        ' Coefficient text shown in the single-span formula row. It is chosen from the value
        ' nospans holds when this method is entered: 1 or less keeps "5 / 384 ", 2 gives "0.0054",
        ' and 3 or more gives "0.0069".
        checkstring = "5 / 384 "


        If nospans >= 3 Then checkstring = "0.0069"
        If nospans = 2 Then checkstring = "0.0054"
        Call C1_Caption2(Doc, "DEFLECTION CHECK :")

        ' Example: deck_Prop = 0 and spanType = 2 give (0 + 1) * 2 = 2. The formula rows below
        ' test nospans = 1 against this value.
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType  'or number of span using slab depth
        If m_rd.PRISAVIA.spanType = 2 And Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
        Else


            If nospans = 2 And m_rd.curProject.version = curVersion_index.v501_21 And Left(m_rd.deckDetails.Name, 4) = "CF60" And onedec = True Then
            End If
        End If


        ' The table has 20 rows in three columns: label, value and verdict. Only some rows are
        ' used, depending on the branch taken.
        tb = C1_FillTable(Doc, "", Font_Caption2, 20, "40%", "43%", "17%")

        C1_FillTableCell(tb, 1, 0, "Allowable deflection ðmax, is the lesser of ", Font_Regular)
        C1_FillTableCell(tb, 2, 0, "1) Effective span/" + m_rd.PRISAVIA.lLoad_cdLnP.ToString + " (= " + Format(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdLnP, "#.0 mm") + " ), and", Font_Regular)
        C1_FillTableCell(tb, 3, 0, "2) " + m_rd.PRISAVIA.lLoad_cdLAnP.ToString + " mm ( absolute maximum value ), and", Font_Regular)
        C1_FillTableCell(tb, 4, 0, "3) Slab depth/10 = ( " + Format(m_rd.PRISAVIA.slab_h / 10, "#.0 mm") + " )", Font_Regular)

        ' The limit is the smallest of three values, all in mm. Example: slab_h = 150 gives 15.0;
        ' deck_leff = 3.0 m with lLoad_cdLnP = 180 gives 16.7; lLoad_cdLAnP = 20. The limit ddd is
        ' therefore 15.0.
        Dim ddd As Single = Min(m_rd.PRISAVIA.slab_h / 10, Min(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdLnP, m_rd.PRISAVIA.lLoad_cdLAnP))

        ' Two spans that differ by more than 0.01 are treated as unequal. In that case only the
        ' position cs_xmP and the result cs_def1 are printed, with no formula.
        If m_rd.PRISAVIA.spanType = 2 And Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then

            C1_FillTableCell(tb, 5, 0, "Max. deflection is at " + Format(m_rd.PRISAVIA.cs_xmP, "#0.00 m") + " from support in longer span.", Font_Regular, , 3)
            C1_FillTableCell(tb, 6, 0, "Max. self weight deflection ", Font_Regular)
            C1_FillTableCell(tb, 6, 1, "= " + Format(m_rd.PRISAVIA.cs_def1, "0.00 mm"), Font_Regular)
        Else
            C1_FillTableCell(tb, 5, 0, "Max. self weight deflection ", Font_Regular)
            ' The formula written here is display text only. The value printed on the next row is
            ' cs_def1, which is read from the data and not computed in this method. The load in
            ' this formula is lLoad_dld + lLoad_dlcW - lLoad_dlcp.
            If nospans = 1 Then
                C1_FillTableCell(tb, 5, 1, "= " + value_str + checkstring + " * " + Format(m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp, "#.00") + " * (" + Format(m_rd.PRISAVIA.deck_leff, "#.00") + "* 1000 )^4 / (" + Format(m_rd.PRISAVIA.deck_Em, "#") + "*" + Format(m_rd.PRISAVIA.deck_Ix, "#") + " )/1000", Font_Regular)
                C1_FillTableCell(tb, 6, 1, "= " + Format(m_rd.PRISAVIA.cs_def1, "0.00 mm"), Font_Regular)
            Else
                C1_FillTableCell(tb, 5, 1, "= " + Format(m_rd.PRISAVIA.cs_def1, "0.00 mm"), Font_Regular)
            End If

        End If

        ' A deflection exactly equal to the limit counts as satisfactory. Only a failure of this
        ' check adds the ponding section on rows 9 to 15.
        If m_rd.PRISAVIA.cs_def1 <= ddd Then

            C1_FillTableCell(tb, 7, 1, "( < " + Format(ddd, "0.00 mm") + " )", Font_Regular)
            C1_FillTableCell(tb, 7, 2, "SATISFACTORY", Font_Regular, Color.Blue, AlignHorzEnum.Center)
            C1_FillTableCell(tb, 8, 0, "***NOTE: Deflection within code limits; ponding is not considered", Font_Regular, , 3)
        Else

            C1_FillTableCell(tb, 7, 1, "( > " + Format(ddd, "0.00 mm") + " )", Font_Regular)
            C1_FillTableCell(tb, 7, 2, "LIMITS EXCEEDED", Font_Regular, Color.Black, AlignHorzEnum.Center)
            C1_FillTableCell(tb, 8, 0, "***NOTE: Limits exceeded; consider ponding", Font_Regular, , 3)
            'Deflection including ponding due to accumulation of rain water
            C1_FillTableCell(tb, 9, 0, "Allowable deflection including ponding ðmax2, is the lesser of ", Font_Regular)
            C1_FillTableCell(tb, 10, 0, "1) Effective span/" + m_rd.PRISAVIA.lLoad_cdL.ToString + " (= " + Format(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdL, "#.0 mm") + " ), and", Font_Regular)
            C1_FillTableCell(tb, 11, 0, "2) " + m_rd.PRISAVIA.lLoad_cdLA.ToString + " mm ( absolute maximum value )", Font_Regular)

            ' The ponding limit has only two terms and no slab-depth term. Example: deck_leff =
            ' 3.0 m with lLoad_cdL = 180 gives 16.7 mm; lLoad_cdLA = 30 gives 30 mm. The limit dd
            ' is therefore 16.7 mm.
            Dim dd As Single = Min(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdL, m_rd.PRISAVIA.lLoad_cdLA)

            If m_rd.PRISAVIA.spanType = 2 And Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then

                C1_FillTableCell(tb, 12, 0, "Max. deflection is at " + Format(m_rd.PRISAVIA.cs_xmP, "#0.00 m") + " from support in longer span.", Font_Regular, , 3)
                C1_FillTableCell(tb, 13, 0, "Max. self weight deflection ", Font_Regular)
                C1_FillTableCell(tb, 13, 1, "= " + Format(m_rd.PRISAVIA.cs_def, "0.00 mm"), Font_Regular)
            Else
                C1_FillTableCell(tb, 12, 0, "Max. self weight deflection ", Font_Regular)
                If nospans = 1 Then
                    ' Unlike the first formula, this load omits the lLoad_dlcp deduction. The
                    ' result printed below is cs_def, not cs_def1.
                    C1_FillTableCell(tb, 12, 1, "= " + value_str + checkstring + " * " + Format(m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcW, "#.00") + " * (" + Format(m_rd.PRISAVIA.deck_leff, "#.00") + "* 1000 )^4 / (" + Format(m_rd.PRISAVIA.deck_Em, "#") + "*" + Format(m_rd.PRISAVIA.deck_Ix, "#") + " )/1000", Font_Regular)
                    C1_FillTableCell(tb, 13, 1, "= " + Format(m_rd.PRISAVIA.cs_def, "0.00 mm"), Font_Regular)
                Else
                    C1_FillTableCell(tb, 12, 1, "= " + Format(m_rd.PRISAVIA.cs_def, "0.00 mm"), Font_Regular)
                End If
            End If

            ' This test is strict the other way round. A cs_def equal to dd falls through to
            ' SATISFACTORY, matching the first check. Row 14 is left empty.
            If m_rd.PRISAVIA.cs_def > dd Then
                C1_FillTableCell(tb, 15, 1, "( > " + Format(dd, "0.00 mm") + " )", Font_Regular)
                C1_FillTableCell(tb, 15, 2, "UNSATISFACTORY", Font_Regular, Color.Red, AlignHorzEnum.Center)
            Else
                C1_FillTableCell(tb, 15, 1, "( < " + Format(dd, "0.00 mm") + " )", Font_Regular)
                C1_FillTableCell(tb, 15, 2, "SATISFACTORY", Font_Regular, Color.Blue, AlignHorzEnum.Center)
            End If
        End If
        Doc.RenderBlock(tb)
    End Sub
    ''' <summary>
    ''' The table is printed only for two spans with iem_flag set. When spanType is 2, the two span
    ''' lengths must also agree within 0.01 m, because the unequal-span branch is empty. Otherwise
    ''' nothing, not even the caption, is written.
    ''' </summary>
    Private Sub csPrintServiceabilityStressCheck(ByVal Doc As C1PrintDocument)

        If m_rd.PRISAVIA.noSpans = 2 And m_rd.PRISAVIA.iem_flag = True Then
            If m_rd.PRISAVIA.spanType = 2 And Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
            Else

                Dim tb As New RenderTable(Doc)
                Call C1_Caption2(Doc, "SERVICEABILITY STRESS CHECK :")
                tb = C1_FillTable(Doc, "", Font_Caption2, 5, "40%", "45%", "15%")
                C1_FillTableCell(tb, 1, 0, "Stress for sagging moment ", Font_Regular)
                C1_FillTableCell(tb, 1, 1, "= " + Format(m_rd.PRISAVIA.CS_sigma_sag_sls, "#0.00"), Font_Regular)
                C1_FillTableCell(tb, 2, 0, "Stress for hogging moment ", Font_Regular)
                C1_FillTableCell(tb, 2, 1, "= " + Format(m_rd.PRISAVIA.CS_sigma_hog_sls, "#0.00"), Font_Regular)
                C1_FillTableCell(tb, 3, 0, "UF for sagging moment ", Font_Regular)
                C1_FillTableCell(tb, 3, 1, "= " + Format(m_rd.PRISAVIA.ufs_sls_sigma_sag, "#0.00"), Font_Regular)
                ' A utilisation factor of exactly 1.00 passes, and anything above it fails. The
                ' same rule applies to the hogging factor below.
                If m_rd.PRISAVIA.ufs_sls_sigma_sag > 1.0 Then
                    C1_FillTableCell(tb, 3, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
                Else
                    C1_FillTableCell(tb, 3, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center)
                End If
                C1_FillTableCell(tb, 4, 0, "UF for hogging moment ", Font_Regular)
                C1_FillTableCell(tb, 4, 1, "= " + Format(m_rd.PRISAVIA.ufs_sls_sigma_hog, "#0.00"), Font_Regular)
                If m_rd.PRISAVIA.ufs_sls_sigma_hog > 1.0 Then
                    C1_FillTableCell(tb, 4, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
                Else
                    C1_FillTableCell(tb, 4, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center)
                End If

                Doc.RenderBlock(tb)
            End If
        End If
    End Sub


    ''' <summary>
    '''     Print the Normal stage report
    ''' </summary>
    ''' <param name="Doc"></param>
    ''' <remarks></remarks>
    Private Sub BS5950_NorStage_melneNia(ByVal Doc As C1PrintDocument)

        ' The section always starts on a fresh page. The calls below add their blocks in sequence,
        ' so reordering them reorders the report.
        Doc.NewPage()
        Call C1_Caption1(Doc, "NORMAL STAGE")
        Call nsPrntLoadingsData(Doc)
        Call nsPrntEffectiveSpanData(Doc)
        Call nsPrntShearResistanceCheck(Doc)
        Call nsPrntPunchingShearCheck(Doc)
        Call nsPrntShearBondResistanceCheck(Doc)
        Call nsPrntBendingResistanceCheck(Doc)
        Call nsPrntFireResistanceCheck(Doc)
        Call nsPrntDeflectionCheck(Doc)

    End Sub


    ''' <summary>
    ''' Prints the summary of area loads, then optional tables of parallel and perpendicular line
    ''' loads. The summary factors dead and superimposed dead loads by psf_dead, and imposed loads
    ''' by psf_live.
    ''' </summary>
    Private Sub nsPrntLoadingsData(ByVal Doc As C1PrintDocument)
        Dim tb As New RenderTable(Doc)

        '1. LOADINGS_
        tb = C1_FillTable(Doc, "LOADINGS : (see construction load calculations for details):", Font_Caption2, 30, "25%", "25%", "25%", "25%")

        C1_FillTableCell(tb, 0, 1, "Unfactored (kN/m²)", Font_Regular)
        C1_FillTableCell(tb, 0, 2, "Factored  (kN/m²)", Font_Regular)

        C1_FillTableCell(tb, 2, 0, "Dead", Font_Regular)
        ' When lLoad_dlcp is non-zero, lLoad_dlc is shown split into two parts whose total is
        ' unchanged. Example: dld 2.40, dlc 0.50, dlcp 0.20 gives "2.40 + 0.30 + 0.20". The total
        ' row still reads 2.90.
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then


            C1_FillTableCell(tb, 2, 1, Format(m_rd.PRISAVIA.lLoad_dld, "#0.00") + " + " +
                                Format(m_rd.PRISAVIA.lLoad_dlc - m_rd.PRISAVIA.lLoad_dlcp, "#0.00") + " + " +
                                Format(m_rd.PRISAVIA.lLoad_dlcp, "#0.00"), Font_Regular)
        Else
            C1_FillTableCell(tb, 2, 1, Format(m_rd.PRISAVIA.lLoad_dld, "#0.00") + " + " +
              Format(m_rd.PRISAVIA.lLoad_dlc, "#0.00"), Font_Regular)

        End If

        C1_FillTableCell(tb, 3, 1, "= " + Format(m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlc, "#0.00 "), Font_Regular)

        ' Factored dead load is psf_dead times (dld + dlc). Example: 1.4 * 2.90 = 4.06.
        C1_FillTableCell(tb, 3, 2, Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlc), "#0.00 "), Font_Regular)

        C1_FillTableCell(tb, 4, 0, "Imposed ", Font_Regular)
        C1_FillTableCell(tb, 4, 1, Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00") + "  + " + Format(m_rd.PRISAVIA.lLoad_ilp, "#0.00"), Font_Regular)
        C1_FillTableCell(tb, 5, 1, "= " + Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp, "#0.00 "), Font_Regular)

        C1_FillTableCell(tb, 5, 2, Format(m_rd.PRISAVIA.psf_live * (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp), "#0.00 "), Font_Regular)


        C1_FillTableCell(tb, 6, 0, "Superimposed dead ", Font_Regular)
        C1_FillTableCell(tb, 6, 1, Format(m_rd.PRISAVIA.lLoad_scs, "#0.00 ") + " + " + Format(m_rd.PRISAVIA.lLoad_sfi, "#0.00") + " + " + Format(m_rd.PRISAVIA.lLoad_ssd, "#0.00 "), Font_Regular)

        C1_FillTableCell(tb, 7, 1, "= " + Format(m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00 "), Font_Regular)

        C1_FillTableCell(tb, 7, 2, Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd), "#0.00 "), Font_Regular)

        C1_FillTableCell(tb, 8, 0, "Total ", Font_Regular)
        C1_FillTableCell(tb, 8, 1, "= " + Format(m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp + m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00 kN/m²"), Font_Regular)
        ' The factored total adds the three factored rows above, each with its own factor. The
        ' unfactored total on the line before sums all seven components directly.
        C1_FillTableCell(tb, 8, 2, Format((m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_dld) + m_rd.PRISAVIA.psf_live * (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) + m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd)), "#0.00 kN/m²"), Font_Regular)

        Doc.RenderBlock(tb)


        'to print loading from PRISAVIA file
        jj = 0
        Dim psf_type As Single
        Dim load_type As String
        Dim hr_val() As Single = Nothing
        Dim load_id() As String = Nothing
        Dim l_val() As Single = Nothing
        Dim v_val() As Single = Nothing
        Dim s_val() As Single = Nothing
        Dim L1() As Single = Nothing
        Dim L2() As Single = Nothing

        ' The table is skipped entirely when NUMALL is 0. The loop reads indices 1 to NUMALL, so
        ' after the call the arrays must hold at least NUMALL + 1 elements. Element 0 is not used.
        If m_rd.PRISAVIA.NUMALL <> 0 Then
            m_rd.PRISAVIA.getParallelLoad(hr_val, load_id, l_val, v_val, L1, L2, Nothing)
            tb = C1_FillTable(Doc, "Line loads parallel to deck span :", Font_Caption2, 20, "25%", "25%", "25%", "25%")
            C1_FillTableCell(tb, jj, 0, "Load No", Font_Regular)
            C1_FillTableCell(tb, jj, 1, "Unfactored (kN/m)", Font_Regular)
            C1_FillTableCell(tb, jj, 2, "Factored  (kN/m)", Font_Regular)
            C1_FillTableCell(tb, jj, 3, "Load Type", Font_Regular)
            jj += 1
            For jd As Integer = 1 To m_rd.PRISAVIA.NUMALL
                C1_FillTableCell(tb, jj, 0, Str(jd), Font_Regular)
                ' Any load_id other than "L" is factored with psf_dead and labelled Superdead.
                If load_id(jd) = "L" Then
                    psf_type = m_rd.PRISAVIA.psf_live
                    load_type = "Live"
                Else
                    psf_type = m_rd.PRISAVIA.psf_dead
                    load_type = "Superdead"
                End If
                C1_FillTableCell(tb, jj, 1, Format(hr_val(jd), "#0.00"), Font_Regular)
                C1_FillTableCell(tb, jj, 2, Format((hr_val(jd) * psf_type), "#0.00"), Font_Regular)
                C1_FillTableCell(tb, jj, 3, load_type, Font_Regular)
                jj += 1
            Next
            Doc.RenderBlock(tb)
        End If
        'Perpendicular
        jj = 0
        ' The same arrays are filled again for perpendicular loads, so the parallel values are no
        ' longer available after this call.
        If m_rd.PRISAVIA.NUMALR <> 0 Then

            m_rd.PRISAVIA.getPerpendicularLoad(hr_val, load_id, l_val, v_val, s_val)
            tb = C1_FillTable(Doc, "Line loads perpendicular to deck span :", Font_Caption2, 20, "25%", "25%", "25%", "25%")
            ' The header row is written only when no parallel table came first. In that case data
            ' rows start at row 1; otherwise they start at row 0 of this table.
            If m_rd.PRISAVIA.NUMALL = 0 Then
                C1_FillTableCell(tb, jj, 0, "Load No", Font_Regular)
                C1_FillTableCell(tb, jj, 1, "Unfactored (kN/m)", Font_Regular)
                C1_FillTableCell(tb, jj, 2, "Factored  (kN/m)", Font_Regular)
                C1_FillTableCell(tb, jj, 3, "Load Type", Font_Regular)
                jj += 1

            End If

            ' Rows are numbered 1 to NUMALR. Factoring follows the same load_id rule as in the
            ' parallel table.
            For jd As Integer = 1 To m_rd.PRISAVIA.NUMALR
                C1_FillTableCell(tb, jj, 0, Str(jd), Font_Regular)
                If load_id(jd) = "L" Then
                    psf_type = m_rd.PRISAVIA.psf_live
                    load_type = "Live"
                Else
                    psf_type = m_rd.PRISAVIA.psf_dead
                    load_type = "Superdead"
                End If
                C1_FillTableCell(tb, jj, 1, Format(hr_val(jd), "#0.00"), Font_Regular)
                C1_FillTableCell(tb, jj, 2, Format((hr_val(jd) * psf_type), "#0.00"), Font_Regular)
                C1_FillTableCell(tb, jj, 3, load_type, Font_Regular)
                jj += 1
            Next


            Doc.RenderBlock(tb)

        End If

    End Sub
End Class
