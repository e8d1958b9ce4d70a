' Lays out the construction-stage loading table and the deck effective-span table for a BS 5950
' report, rendering both into a C1PrintDocument from values held in m_rd.PRISAVIA.
' csPrntLoadingsData sets the shared nospans field, and csPrntEffectiveSpanData overwrites
' m_rd.PRISAVIA.span. Because of that, the order in which these two methods run changes what the
' loadings table sees as the span.
Imports C1.C1PrintDocument
Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator
    'Class for generating output document

#Region " Global "
#End Region


    Private Sub csPrntLoadingsData(ByVal Doc As C1PrintDocument)

        Dim Tb As RenderTable = New RenderTable(Doc)
        Dim dblSpanWidth As Single = 0

        ' Span per bay between props; for example, span 4.5 with deck_Prop 0 gives 4.5, which is
        ' over 3 and selects the central-strip rows below when spanType is 1.
        dblSpanWidth = (m_rd.PRISAVIA.span / (m_rd.PRISAVIA.deck_Prop + 1))
        ' Bay count across all spans, for example deck_Prop 1 with spanType 1 gives 2. It decides
        ' whether the table splits the construction load into "one span" and "adjacent span(s)"
        ' rows.
        nospans = CInt((m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType)

        Dim loadrows As Integer = 7
        ' The ponding row appears only when lLoad_dlcp is nonzero, so that case needs one more
        ' table row.
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then loadrows = 8

        C1_FillTable(Doc, Tb, loadrows, New String() {"40%", "30%", "30%"})

        C1_FillTableCell(Tb, 0, 0, "LOADINGS", Font_Caption2)
        C1_FillTableCell(Tb, 0, 1, "Unfactored(kN/m²)", Font_Caption2)
        C1_FillTableCell(Tb, 0, 2, "Factored(kN/m²)", Font_Caption2)

        C1_FillTableCell(Tb, 1, 0, "Self weight of decking")
        C1_FillTableCell(Tb, 1, 1, Format(m_rd.PRISAVIA.lLoad_dld, "#0.00 "))
        C1_FillTableCell(Tb, 1, 2, Format(m_rd.PRISAVIA.psf_dead * m_rd.PRISAVIA.lLoad_dld, "#0.00 "))

        C1_FillTableCell(Tb, 2, 0, "Self weight of concrete slab (wet)")
        Debug.Print("" & m_rd.PRISAVIA.lLoad_dlcW & ", " & m_rd.PRISAVIA.lLoad_dlcp)
        ' lLoad_dlcW includes the ponding weight, so the wet slab row subtracts it. The ponding
        ' part then gets its own row and is not counted twice.
        C1_FillTableCell(Tb, 2, 1, Format(m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "))
        C1_FillTableCell(Tb, 2, 2, Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp), "#0.00 "))

        ' cnt tracks the last filled row, so the optional rows below shift everything after them
        ' down by one.
        Dim cnt As Integer = 2

        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then
            cnt += 1
            C1_FillTableCell(Tb, cnt, 0, "Additional slab weight due to ponding ")
            C1_FillTableCell(Tb, cnt, 1, Format(m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "))
            C1_FillTableCell(Tb, cnt, 2, Format(m_rd.PRISAVIA.psf_dead * m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "))
        End If

        If (m_rd.PRISAVIA.deck_Prop = 0 And dblSpanWidth > 3 And m_rd.PRISAVIA.spanType = 1) Then
            '' single span -- limit construction load to central 3m strip
            cnt += 1
            C1_FillTableCell(Tb, cnt, 0, "Construction load (central 3m length)")
            C1_FillTableCell(Tb, cnt, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00 "))
            C1_FillTableCell(Tb, cnt, 2, Format(m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc, "#0.00 "))
            cnt += 1
            C1_FillTableCell(Tb, cnt, 0, "Construction load (other areas)")
            ' Outside the central strip the table shows half the construction load; for example,
            ' 1.50 gives 0.75 unfactored.
            C1_FillTableCell(Tb, cnt, 1, Format(m_rd.PRISAVIA.lLoad_ilc / 2, "#0.00 "))
            C1_FillTableCell(Tb, cnt, 2, Format(m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc / 2, "#0.00 "))

        Else
            If (nospans > 1) Then
                cnt += 1

                C1_FillTableCell(Tb, cnt, 0, "Construction load (one span)")
            Else
                cnt += 1

                C1_FillTableCell(Tb, cnt, 0, "Construction load")
            End If

            C1_FillTableCell(Tb, cnt, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00 "))
            C1_FillTableCell(Tb, cnt, 2, Format(m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc, "#0.00 "))

            If (nospans > 1) Then
                cnt += 1

                C1_FillTableCell(Tb, cnt, 0, "Construction load (adjacent span(s))")
                ' Adjacent spans show a third of the construction load; for example, 1.50 gives
                ' 0.50 before the psf_live factor.
                C1_FillTableCell(Tb, cnt, 1, Format(m_rd.PRISAVIA.lLoad_ilc / 3, "#0.00 "))
                C1_FillTableCell(Tb, cnt, 2, Format(m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc / 3, "#0.00 "))
            End If
        End If

        Doc.RenderBlock(Tb)

        Tb = C1_FillTable(Doc, "", Font_Caption2, 2, New String() {"40%", "60%"})
        C1_FillTableCell(Tb, 0, 0, "Total factored load (maximum)")

        ' Shows each factored component as a sum, always using the full construction load rather
        ' than the reduced strip or adjacent values.
        C1_FillTableCell(Tb, 0, 1, "= " & Format(m_rd.PRISAVIA.psf_dead * m_rd.PRISAVIA.lLoad_dld, "#0.00") &
                         " + " & Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp), "#0.00") &
                         " + " & Format(m_rd.PRISAVIA.psf_dead * m_rd.PRISAVIA.lLoad_dlcp, "#0.00") &
                         "  + " & Format(m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc, "#0.00"))

        ' The dlcp terms cancel here, so psf_dead times (dlcW + dld) equals the three dead-load
        ' terms shown in the sum above.
        C1_FillTableCell(Tb, 1, 1, "= " & Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlcW + m_rd.PRISAVIA.lLoad_dld) + m_rd.PRISAVIA.psf_live * m_rd.PRISAVIA.lLoad_ilc, "#0.00 kN/m²"))
        Doc.RenderBlock(Tb)
    End Sub

    Private Sub csPrntEffectiveSpanData(ByVal Doc As C1PrintDocument)


        Dim Tb As RenderTable = New RenderTable(Doc)
        Dim dblSpanWidth As Single = 0

        ' Computed from span before it is reassigned below, so it reflects the value m_rd held on
        ' entry.
        dblSpanWidth = (m_rd.PRISAVIA.span / (m_rd.PRISAVIA.deck_Prop + 1))
        Dim cnt As Integer = 0
        Tb = C1_FillTable(Doc, "EFFECTIVE SPAN OF DECK :", Font_Caption2, 6, New String() {"40%", "60%"})

        ' The assignment persists in m_rd, so any later reader of span sees the larger of span1
        ' and span2 for spanType 2, and span1 otherwise.
        If (m_rd.PRISAVIA.spanType = 2) Then ''cantilever
            m_rd.PRISAVIA.span = Math.Max(m_rd.PRISAVIA.span1, m_rd.PRISAVIA.span2)
        Else
            m_rd.PRISAVIA.span = m_rd.PRISAVIA.span1
        End If

        If m_rd.PRISAVIA.curVersion = 2 Then
            If m_rd.PRISAVIA.deck_Prop = 0 Then
                ' With no props and spanType 1, Le is simply the stored slab_clearSpan and no
                ' comparison is printed.
                If (m_rd.PRISAVIA.spanType = 1) Then
                    C1_FillTableCell(Tb, cnt, 0, "Effective span Le, is the clear span ")
                    cnt += 1
                    C1_FillTableCell(Tb, cnt, 0, "Therefore Le")
                    C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#.00 m"))
                Else
                    C1_FillTableCell(Tb, cnt, 0, "Effective span Le, is the smaller of ")
                    cnt += 1
                    C1_FillTableCell(Tb, cnt, 0, "1) clear span + support width / 2, and ")
                    cnt += 1
                    C1_FillTableCell(Tb, cnt, 0, "2) clear span + deck depth / 2, and ")
                    cnt += 1
                    C1_FillTableCell(Tb, cnt, 0, "Therefore Le ")
                    C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#0.00 ") & " + MIN[" & Format(m_rd.PRISAVIA.supwidth / 2 / 1000, "#0.00 ") & ", " & Format(m_rd.PRISAVIA.deck_h / 2 / 1000, "#0.00") & "]")
                    cnt += 1
                    ' Support width and deck depth are in millimetres, so the smaller half is
                    ' divided by 1000. For example, clear span 3.00, supwidth 200 and deck_h 60
                    ' give min(100, 30) / 1000 = 0.03, so Le = 3.03.
                    C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan + Math.Min(m_rd.PRISAVIA.supwidth / 2, m_rd.PRISAVIA.deck_h / 2) / 1000, "#0.00 "))
                End If
            Else ''prop
                C1_FillTableCell(Tb, cnt, 0, "Clear span ")
                C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.span, "#.00 m") & " / (" & m_rd.PRISAVIA.deck_Prop & " + 1) - " & Format(m_rd.PRISAVIA.propWidth / 2 / 1000, "0.00"))
                cnt += 1
                ' Propped bay clear span: for example, span 6, deck_Prop 1 and propWidth 100 give
                ' 6 / 2 − 0.05 = 2.95 m.
                Dim span As Single = m_rd.PRISAVIA.span / (m_rd.PRISAVIA.deck_Prop + 1) - m_rd.PRISAVIA.propWidth / 2 / 1000
                C1_FillTableCell(Tb, cnt, 1, "= " & Format(span, "0.00 m"))
                cnt += 1

                C1_FillTableCell(Tb, cnt, 0, "Effective span Le, is the smaller of ")
                cnt += 1
                C1_FillTableCell(Tb, cnt, 0, "1) clear span + prop width  / 2, and ")
                cnt += 1
                C1_FillTableCell(Tb, cnt, 0, "2) clear span + deck depth / 2, and ")
                cnt += 1
                C1_FillTableCell(Tb, cnt, 0, "Therefore Le ")
                C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan, "#0.00 ") & " + MIN[" & Format(m_rd.PRISAVIA.propWidth / 2 / 1000, "#0.00 ") & ", " & Format(m_rd.PRISAVIA.deck_h / 2 / 1000, "#0.00") & "]")
                cnt += 1
                ' Same rule as the unpropped case, but the prop width stands in for the support
                ' width in the smaller-of comparison.
                C1_FillTableCell(Tb, cnt, 1, "= " & Format(m_rd.PRISAVIA.slab_clearSpan + Math.Min(m_rd.PRISAVIA.propWidth / 2, m_rd.PRISAVIA.deck_h / 2) / 1000, "#0.00 "))
            End If
        Else 'for earlier version
            ' Earlier versions use fixed row indices 0 to 4 instead of the cnt counter.
            C1_FillTableCell(Tb, 0, 0, "Effective span Le, is the smaller of ")
            C1_FillTableCell(Tb, 1, 0, "  1) c/c of supports ")
            C1_FillTableCell(Tb, 1, 1, "= " & Format(m_rd.PRISAVIA.span, "#.00 m"))
            ' typeofdeck 0 adds the bearing width to the clear span; any other value adds the deck
            ' depth instead, both in millimetres.
            If (m_rd.PRISAVIA.typeofdeck = 0) Then ''Composite slab
                C1_FillTableCell(Tb, 2, 0, "  2) clear span + bearing width ")
                C1_FillTableCell(Tb, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & " + " & m_rd.PRISAVIA.deck_bearingW & " / 1000")
                C1_FillTableCell(Tb, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_bearingW / 1000, "#.00 m"))
            Else
                C1_FillTableCell(Tb, 2, 0, "  2) clear span + deck depth ")
                C1_FillTableCell(Tb, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & "  +  " & Format(m_rd.PRISAVIA.deck_h, "#.0 ") & "/ 1000 ")
                C1_FillTableCell(Tb, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_h / 1000, "#.00 m"))
            End If
            C1_FillTableCell(Tb, 4, 0, "  Therefore Le ")
            ' Le is read from deck_leff as stored, not recomputed from the two candidates printed
            ' above.
            C1_FillTableCell(Tb, 4, 1, "= " & Format(m_rd.PRISAVIA.deck_leff, "#0.00 m"))
        End If

        ' The note is emitted only when the two spans differ by more than 0.01. Since it is
        ' written before RenderBlock, it appears above the table in the document.
        If Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
            C1_Regular(Doc, "NOTE: Critical span is longer span  ", False)
        End If
        Doc.RenderBlock(Tb)

    End Sub

End Class
