' Writes the shear-related sections of the BS 5950 slab design report: effective span, shear
' resistance, punching shear and shear bond. Each method builds a C1 RenderTable through
' C1_FillTable, fills rows with C1_FillTableCell while advancing a row counter, and then renders
' the table into the passed document. Most values come from m_rd.PRISAVIA and are printed with
' Format, not recomputed. Two exceptions are the effective-span method, which writes span back
' onto that data before printing it, and the maximum applied shear, which is calculated locally
' for display. Unity factors above 1 are shown as FAIL in red, and all other values as PASS in
' blue.
Imports C1.C1PrintDocument
Imports PRISAVIA

Partial Public Class MelneniaBS5950ReportGenerator
	Inherits MelneniaBasicReportGenerator


    ''' <summary>
    ''' Prints how the effective span Le is defined and worked out, and adds a
    ''' reinforcement-percentage check for deck type 0 with conType 2.
    ''' </summary>
    Private Sub nsPrntEffectiveSpanData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim fillc As New RenderTable(Doc)
        ' ii is the row index in fillc. It starts at 0 and goes up by one before each new row.
        Dim ii As Integer

        fillc = C1_FillTable(Doc, "EFFECTIVE SPAN :", Font_Caption2, 20, {"40%", "50%", "10%"})

        ' With spanType 2 the larger of span1 and span2 is stored in span, and otherwise span1 is
        ' used. The value is written back to the shared data, and the non-BS_5950 branch prints it
        ' on its c/c row.
        If m_rd.PRISAVIA.spanType = 2 Then
            m_rd.PRISAVIA.span = System.Math.Max(m_rd.PRISAVIA.span1, m_rd.PRISAVIA.span2)
        Else
            m_rd.PRISAVIA.span = m_rd.PRISAVIA.span1
        End If

        ii = 0

        'Effective span definition (Reference BS 5950-4 (1994))
        If m_rd.curProject.version = PRISAVIA.modGLB.curVersion_index.BS_5950 Then
            ' With spanType 1 only the clear span is shown. Any other spanType shows the
            ' smaller-of working with overall depth and support width.
            If m_rd.PRISAVIA.spanType = 1 Then

                C1_FillTableCell(fillc, ii, 0, "Effective span Le, is the clear span ", Font_Regular)

                ii = ii + 1
                C1_FillTableCell(fillc, ii, 0, "Therefore Le", Font_Regular)
                C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#.00 m"), Font_Regular)

            Else
                C1_FillTableCell(fillc, ii, 0, "Effective span Le, is the smaller of ", Font_Regular)

                ii = ii + 1
                C1_FillTableCell(fillc, ii, 0, "1) clear span + slab overall depth / 2, and ", Font_Regular)

                ii = ii + 1
                C1_FillTableCell(fillc, ii, 0, "2) clear span + support width / 2, and ", Font_Regular)

                ii = ii + 1
                C1_FillTableCell(fillc, ii, 0, "Therefore Le ", Font_Regular)
                C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#0.00 ") & " + " & "MIN[" & Format((m_rd.PRISAVIA.slab_h / 2 / 1000), "#0.00 ") & ", " & Format((m_rd.PRISAVIA.supwidth / 2 / 1000), "#0.00") & "]", Font_Regular)

                ii = ii + 1
                ' Division comes before addition, so only the smaller half-width is converted from
                ' mm to m. For example, a clear span of 3.00 m, slab_h 150 and supwidth 100 give
                ' 3.00 + Min(75, 50)/1000 = 3.05.
                C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan + System.Math.Min((m_rd.PRISAVIA.slab_h / 2), _
                (m_rd.PRISAVIA.supwidth / 2)) / 1000, "#0.00 "), Font_Regular)

            End If
        Else
            C1_FillTableCell(fillc, ii, 0, "Effective span Le, is the smaller of ", Font_Regular)

            ii = ii + 1
            C1_FillTableCell(fillc, ii, 0, "1) c/c of supports ", Font_Regular)
            C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.span, "#.00 m"), Font_Regular)

            ii = ii + 1
            ' typeofdeck 0 adds the bearing width in mm, converted to m, to the clear span. Other
            ' deck types add slab_h and subtract deck_yp, both in mm.
            If m_rd.PRISAVIA.typeofdeck = 0 Then
                C1_FillTableCell(fillc, ii, 0, "2) clear span + bearing width ", Font_Regular)
                C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#0.00 ") & " + " & CStr(m_rd.PRISAVIA.deck_bearingW) & " / 1000", Font_Regular)
                ii = ii + 1
                C1_FillTableCell(fillc, ii, 1, "= " & Format((m_rd.PRISAVIA.slab_clearSpan + m_rd.PRISAVIA.deck_bearingW / 1000), "#.00 m"), Font_Regular)
            Else
                C1_FillTableCell(fillc, ii, 0, "2) clear span + slab overall depth - depth to centroid", Font_Regular)
                C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#0.## ") & "  + " & Format(m_rd.PRISAVIA.slab_h, "0.## ") & " / 1000 - " & Format(m_rd.PRISAVIA.deck_yp, "0.##") & " / 1000", Font_Regular)
                ii = ii + 1
                C1_FillTableCell(fillc, ii, 1, "= " & Format((m_rd.PRISAVIA.slab_clearSpan + m_rd.PRISAVIA.slab_h / 1000 - m_rd.PRISAVIA.deck_yp / 1000), "#.## m"), Font_Regular)
            End If
            ii = ii + 1
            C1_FillTableCell(fillc, ii, 0, "Therefore Le ", Font_Regular)
            ' The final Le row prints the stored slab_Leff, which is not derived from the two
            ' candidate rows above it.
            C1_FillTableCell(fillc, ii, 1, "= " & Format(m_rd.PRISAVIA.slab_Leff, "#.## m"), Font_Regular)

        End If

        If m_rd.PRISAVIA.typeofdeck = 0 And m_rd.PRISAVIA.conType = 2 Then
            ' bW is half of (deck_st - deck_wcr + deck_wtr). The bar percentage is taken over bW
            ' times slab_h. For example, bar_a 100, bW 150 and slab_h 130 give 100*100/(150*130) ≈
            ' 0.51 %. A zero denominator gives an infinite or NaN Single rather than an exception.
            Dim bW As Single = (m_rd.PRISAVIA.deck_st - m_rd.PRISAVIA.deck_wcr + m_rd.PRISAVIA.deck_wtr) / 2
            Dim actPerc As Single = 100 * m_rd.PRISAVIA.bar_a / (bW * m_rd.PRISAVIA.slab_h)
            Dim Amesh As Single = m_rd.PRISAVIA.mesh_A
            ' The mesh percentage uses a 1000 mm width and the depth slab_h - deck_h. For example,
            ' mesh_A 142, slab_h 130 and deck_h 60 give 14200/70000 ≈ 0.20 %, so PercMesh ≈ 0.10
            ' %.
            Dim mpc As Single = 100 * Amesh / (1000 * (m_rd.PRISAVIA.slab_h - m_rd.PRISAVIA.deck_h))
            ii = ii + 1
            Dim PercMesh As Single = 0.5 * mpc

            C1_FillTableCell(fillc, ii, 0, "Percentage of bar reinforcement ", Font_Regular)
            C1_FillTableCell(fillc, ii, 1, "= " & Format(actPerc, "#0.00 \%"), Font_Regular)

            ii = ii + 1
            C1_FillTableCell(fillc, ii, 0, "Recommended minimum reinforcement over supports", Font_Regular)
            C1_FillTableCell(fillc, ii, 1, "= " & Format(PercMesh, "#0.00 \%"), Font_Regular)
            ii = ii + 1
            ' The cracking note is added only when the bar percentage is strictly greater than
            ' PercMesh. Its row is still reserved when the note is not shown.
            If actPerc > PercMesh Then
                C1_FillTableCell(fillc, ii, 0, "Note: It is recommended that the reinforcement over the supports is increased to control cracking", Font_Regular, , 3)
            End If
        End If

        Doc.RenderBlock(fillc)

    End Sub

    ''' <summary>
    ''' Prints the maximum applied shear, the concrete stresses, the shear resistance and its unity
    ''' factor, then a second table with a detailing note about bar anchorage.
    ''' </summary>
    Private Sub nsPrntShearResistanceCheck(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim fillc As New RenderTable(Doc)

        ' Rows are counted from zero in each new table, so the counter is reset before filling.
        jj = 0


        fillc = C1_FillTable(Doc, "SHEAR RESISTANCE CHECK :", Font_Caption2, 20, {"40%", "50%", "10%"})


        C1_FillTableCell(fillc, jj, 0, "Maximum applied shear ", Font_Regular)

        ' The load working is written only when NUMALL and NUMALR are both zero. Otherwise the
        ' label row has no value, and only the result on the next row is shown.
        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(fillc, jj, 1, "= 0.5 * " & Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_dld) + m_rd.PRISAVIA.psf_live * _
                            (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) + m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd), "#0.00") & _
                            " * " & Format(m_rd.PRISAVIA.slab_Leff, "#0.00"), Font_Regular)

        End If

        jj = jj + 1

        Dim Vmax As Single
        ' Vmax is half the factored load total times slab_Leff. For example, psf_dead 1.4 with dlc
        ' + dld = 2.6, psf_live 1.6 with ilo + ilp = 3.5, and surface loads summing to 1.0 give
        ' 3.64 + 5.6 + 1.4 = 10.64. With Leff 4.0 this makes Vmax = 0.5 * 10.64 * 4 = 21.28 kN/m.
        ' Vmax is only displayed, and the unity factor below is read from ufs_hh.
        Vmax = 0.5 * _
               (m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_dld) + m_rd.PRISAVIA.psf_live * _
               (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) + m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd)) * m_rd.PRISAVIA.slab_Leff

        C1_FillTableCell(fillc, jj, 1, "= " & Format(Vmax, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1

        ' The v row is skipped when ns_v is not positive, but jj still advances, so that row stays
        ' empty.
        If m_rd.PRISAVIA.ns_v > 0.0 Then

            C1_FillTableCell(fillc, jj, 0, "Shear stress in concrete, v", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_v, "#0.00 N/mm²"), Font_Regular)
        End If

        jj = jj + 1

        C1_FillTableCell(fillc, jj, 0, "Shear strength of concrete, vc", Font_Regular)
        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_vc, "#0.00 N/mm²"), Font_Regular)

        jj = jj + 1

        ' Both branches print the same resistance formula. Deck type 0 also lists ns_VRc, ns_VRp
        ' and their sum, and the ns_Vr row that follows shows the final value for either branch.
        If m_rd.PRISAVIA.typeofdeck <> 0 Then

            C1_FillTableCell(fillc, jj, 0, "Shear resistance", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_br, "#0.00") & " * " & Format(m_rd.PRISAVIA.deck_ds_V, "#0.00") & " * " & Format(m_rd.PRISAVIA.ns_vc, "#0.00") & " / " & Format(m_rd.PRISAVIA.deck_st, "#0.00"), Font_Regular)

        Else

            C1_FillTableCell(fillc, jj, 0, "Shear resistance of concrete ", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_br, "#0.00") & " * " & Format(m_rd.PRISAVIA.deck_ds_V, "#0.00") & " * " & Format(m_rd.PRISAVIA.ns_vc, "#0.00") & " / " & Format(m_rd.PRISAVIA.deck_st, "#0.00"), Font_Regular)

            jj = jj + 1
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_VRc, "#0.00 kN/m"), Font_Regular)
            jj = jj + 1
            C1_FillTableCell(fillc, jj, 0, "Shear resistance of end diaphragm", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_VRp, "#0.00 kN/m") & "  *** test value", Font_Regular)
            jj = jj + 1
            C1_FillTableCell(fillc, jj, 0, "Total shear resistance of slab", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_VRc, "#0.00") & " + " & Format(m_rd.PRISAVIA.ns_VRp, "#0.00"), Font_Regular)

        End If

        jj = jj + 1

        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Vr, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1

        C1_FillTableCell(fillc, jj, 0, "UNITY FACTOR ", Font_Regular)

        ' Only values strictly above 1 fail, so a unity factor of exactly 1.00 is shown as PASS.
        If m_rd.PRISAVIA.ufs_hh > 1 Then
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_hh, "#0.00"), Font_Regular, Color.Red)
            C1_FillTableCell(fillc, jj, 2, "FAIL", Font_Regular, Color.Red)
        Else
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_hh, "#0.00"), Font_Regular)
            C1_FillTableCell(fillc, jj, 2, "PASS", Font_Regular, Color.Blue)
        End If

        Doc.RenderBlock(fillc)

        ' A separate single-column table holds the anchorage note, and it is rendered even when no
        ' note is written.
        fillc = C1_FillTable(Doc, "", Font_Caption2, 3, {"90%"})


        If m_rd.PRISAVIA.typeofdeck = 0 Then

            ' Straight bars are noted only when v < 0.5 vc, bar_dia is non-zero and fire_prd is 60
            ' or less. For example, v 0.3 and vc 0.8 give 0.3 < 0.4. If bar_dia is 0 under those
            ' conditions, no note is written.
            If m_rd.PRISAVIA.ns_v < 0.5 * m_rd.PRISAVIA.ns_vc And m_rd.PRISAVIA.bar_dia <> 0 And m_rd.PRISAVIA.fire_prd <= 60 Then

                C1_FillTableCell(fillc, 0, 0, "NOTE: v < 0.5 vc i.e straight bars may be used with an anchorage length of 70 mm from the edge of the support. See BS 8110 : Part 1 : 1997 : Cl. 3.12.9.4.", Font_Regular)

            ElseIf (m_rd.PRISAVIA.ns_v >= 0.5 * m_rd.PRISAVIA.ns_vc) Or (m_rd.PRISAVIA.fire_prd > 60) Then
                ' Within the L-bar case, v below 0.5 vc means the note was reached only through
                ' fire_prd > 60, so the fire wording is used. Both L-bar notes go in row 1.
                If (m_rd.PRISAVIA.fire_prd > 60) And (m_rd.PRISAVIA.ns_v < 0.5 * m_rd.PRISAVIA.ns_vc) Then
                    C1_FillTableCell(fillc, 1, 0, "NOTE: Properly anchored L-bars must be used at the supports for fire resistance in excess of 60 mins", Font_Regular)
                Else
                    C1_FillTableCell(fillc, 1, 0, "NOTE: v > 0.5vc i.e properly anchored L-bars must be used at the supports. See BS 8110 : Part 1 : 1997 : Cl. 3.12.9.4.", Font_Regular)
                End If
            End If

        End If


        Doc.RenderBlock(fillc)

    End Sub

    ''' <summary>
    ''' Prints the punching shear result for the critical line load, or "Not Applicable" when NUMALL
    ''' and NUMALR are both zero.
    ''' </summary>
    Private Sub nsPrntPunchingShearCheck(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim fillc As New RenderTable(Doc)

        jj = 0

        fillc = C1_FillTable(Doc, "PUNCHING SHEAR CHECK :", Font_Caption2, 20, {"40%", "50%", "10%"})

        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(fillc, jj, 0, "Not Applicable", Font_Regular)
        Else
            C1_FillTableCell(fillc, jj, 0, "Critical line load for punching shear", Font_Regular)

            ' punch_loadType 1 names a parallel load and 2 a perpendicular one. Any other value
            ' leaves the value cell empty.
            If m_rd.PRISAVIA.punch_loadType = 1 Then
                C1_FillTableCell(fillc, jj, 1, "= Parallel Load Number " & m_rd.PRISAVIA.punch_failLoad, Font_Regular)
            End If

            If m_rd.PRISAVIA.punch_loadType = 2 Then
                C1_FillTableCell(fillc, jj, 1, "= Perpendicular Load Number " & m_rd.PRISAVIA.punch_failLoad, Font_Regular)
            End If

            jj = jj + 1

            C1_FillTableCell(fillc, jj, 0, "Critical perimeter", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.punch_shearA, "0 mm²"), Font_Regular)

            jj = jj + 1

            C1_FillTableCell(fillc, jj, 0, "Punching shear stress in concrete", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.punch_punchVMax, "#0.00 N/mm²"), Font_Regular)

            jj = jj + 1

            C1_FillTableCell(fillc, jj, 0, "Punching shear strength", Font_Regular)
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.punch_punchVdes, "#0.00  N/mm²"), Font_Regular)

            jj = jj + 1

            C1_FillTableCell(fillc, jj, 0, "UNITY FACTOR", Font_Regular)
            ' ufs_pp is judged with the same strict greater-than-1 rule as the shear check.
            If m_rd.PRISAVIA.ufs_pp > 1 Then
                C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_pp, "#0.00 "), Font_Regular, Color.Red)
                C1_FillTableCell(fillc, jj, 2, "FAIL", Font_Regular, Color.Red)
            Else
                C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_pp, "#0.00 "), Font_Regular)
                C1_FillTableCell(fillc, jj, 2, "PASS", Font_Regular, Color.Blue)
            End If

        End If

        Doc.RenderBlock(fillc)

    End Sub

    ''' <summary>
    ''' Prints the shear span, the applied shear, the deck and anchorage resistances, and the shear
    ''' bond unity factor, all read from stored results.
    ''' </summary>
    Private Sub nsPrntShearBondResistanceCheck(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim fillc As New RenderTable(Doc)
        Dim msg As String = ""


        jj = 0


        fillc = C1_FillTable(Doc, "SHEAR BOND RESISTANCE CHECK :", Font_Caption2, 30, {"40%", "50%", "10%"})

        ' jj is advanced before the first row, so row 0 of this table stays empty.
        jj = jj + 1

        C1_FillTableCell(fillc, jj, 0, "Shear span ", Font_Regular)
        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            ' The Leff/4 working appears only when NUMALL and NUMALR are both zero. The stored
            ' ns_Lv is always printed on the next row.
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.slab_Leff, "#0.00 ") & " / 4", Font_Regular)

        End If
        jj = jj + 1
        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Lv, "#0.00 m"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(fillc, jj, 0, "Applied shear", Font_Regular)
        ' The subtraction working is shown only for deck_Prop 0, and jj moves on only in that
        ' case. Otherwise ns_Vas lands on the same row as the "Applied shear" label.
        If m_rd.PRISAVIA.deck_Prop = 0 Then
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Va, "0.0") & " - " & _
                             "1.0 * (" & Format(m_rd.PRISAVIA.lLoad_dld, "0.00") & " + " & Format(m_rd.PRISAVIA.lLoad_dlc, "#.00") & ") * 0.5 * " & Format(m_rd.PRISAVIA.slab_Leff, "0.0") & " * 1.0 ", Font_Regular)
            jj = jj + 1
        End If
        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Vas, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(fillc, jj, 0, "Shear bond resistance", Font_Regular)

        fac = 1.05
        ' ns_V_deck and ns_V_stud are divided by 1000 for display, so a stored 12500 prints as
        ' 12.50 kN/m.
        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_V_deck / 1000, "#0.00") & " kN/m", Font_Regular)

        jj = jj + 1
        C1_FillTableCell(fillc, jj, 0, "Anchorage resistance", Font_Regular)
        C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_V_stud / 1000, "#0.##") & " kN/m", Font_Regular)

        jj = jj + 1
        C1_FillTableCell(fillc, jj, 0, "Total shear resistance", Font_Regular)
        ' The text shows deck/1000 plus half of stud/1000 beside the stored ns_VS. ns_VS itself is
        ' not recalculated here.
        C1_FillTableCell(fillc, jj, 1, "= (" & Format(m_rd.PRISAVIA.ns_V_deck, "#0.##") & "/1000) + [(" & Format(m_rd.PRISAVIA.ns_V_stud, "#0.##") & "/1000)]/2" & " = " & Format(m_rd.PRISAVIA.ns_VS, "#0.##") & " kN/m", Font_Regular, , 2)

        jj = jj + 1

        C1_FillTableCell(fillc, jj, 0, "UNITY FACTOR ", Font_Regular)

        ' Unlike the other checks, a failing ufs_gg keeps the value cell uncoloured, and only the
        ' FAIL/PASS cell is red or blue.
        If m_rd.PRISAVIA.ufs_gg > 1 Then
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_gg, "#0.00"), Font_Regular)
            C1_FillTableCell(fillc, jj, 2, "FAIL", Font_Regular, Color.Red, , 1)
        Else
            C1_FillTableCell(fillc, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_gg, "#0.00"), Font_Regular)
            C1_FillTableCell(fillc, jj, 2, "PASS", Font_Regular, Color.Blue, , 1)
        End If

        Doc.RenderBlock(fillc)

    End Sub

End Class
