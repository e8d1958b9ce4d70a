' Writes two sections of a calculation report into a C1PrintDocument: a shear resistance check and
' a web crushing resistance check for the deck. Both methods read results already held in
' m_rd.PRISAVIA, plus the project version and deck name. They print a caption and a position note,
' then build tables one at a time with C1_FillTable and C1_FillTableCell. Each table is emitted
' with Doc.RenderBlock, so blocks appear in the order the calls are made. A unity factor above 1
' prints FAIL in red, and any other value prints PASS in blue.
Imports C1.C1PrintDocument

Partial Public Class MelneniaBS5950ReportGenerator : Inherits MelneniaBasicReportGenerator


#Region "Calculation Report"
    ''' <summary>
    ''' prints to the C1PrintDocument the Shear Resistance Check
    ''' </summary>
    Private Sub csPrntShearResistanceCheck(ByVal Doc As C1PrintDocument)
        Dim rt As New RenderTable(Doc)

        ' nospans, K1, K2, K3 and va1 are class members, not locals, so the values set here stay
        ' after the call. For example, deck_Prop 1 with spanType 1 gives (1+1)*1 = 2, while
        ' deck_Prop 0 with spanType 2 gives 2 as well.
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType   ' change nospans for single-span approach

        Dim ll As String
        ' Three or more effective spans take the first branch and two spans take the second.
        ' Anything else, such as one span with no prop, shows the full cs_Va with no " / 2"
        ' suffix. In the multi-span branches, va1 is halved and ll adds " / 2" to the printed
        ' formula so the text matches the value.
        If nospans >= 3 Then
            K1 = 1.1
            K2 = 1.2
            K3 = 2.5
            ll = " / 2"
            va1 = m_rd.PRISAVIA.cs_Va / 2
        ElseIf nospans = 2 Then
            K1 = 1.25
            K2 = 1.25
            K3 = 2.5
            ll = " / 2"
            va1 = m_rd.PRISAVIA.cs_Va / 2
            va3 = m_rd.PRISAVIA.cs_VaW / 2
        Else
            K1 = 0.5
            K2 = 0.5

            K3 = 1.5
            ll = ""
            va1 = m_rd.PRISAVIA.cs_Va
        End If

        C1_Caption2(Doc, "SHEAR RESISTANCE CHECK :", False)

        ' The position note follows the support layout. A single span without props is checked at
        ' the exterior support, and any prop moves the check to the first prop. A multi-span deck
        ' without props is checked at the first interior support.
        If m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 Then
            C1_Regular(Doc, "*** Check at exterior support ", False, False)
        ElseIf m_rd.PRISAVIA.deck_Prop <> 0 Then
            C1_Regular(Doc, "*** Check at first interior prop position ", False, False)
        Else
            C1_Regular(Doc, "*** Check at first interior support position ", False, False)
        End If

        rt = C1_FillTable(Doc, "", Font_Caption2, 3, New String() {"40%", "45%", "15%"})

        ' applied shear
        If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
            ' This branch is taken only for spanType 2 when the two spans differ by more than
            ' 0.01. For example, spans 3.0 and 3.5 take it, but 3.000 and 3.005 do not. It shows
            ' the precomputed reaction cs_RLM and shear cs_VaM instead of the K-factor formula.
            C1_FillTableCell(rt, 0, 0, "End reaction (longer span), Ra", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rt, 0, 1, "= " & Format(m_rd.PRISAVIA.cs_RLM, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)

            C1_FillTableCell(rt, 1, 0, "Applied shear ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            If m_rd.PRISAVIA.noSpans <> 2 OrElse Not m_rd.PRISAVIA.iem_flag Then
                C1_FillTableCell(rt, 1, 1, "= " & Format(m_rd.PRISAVIA.cs_RLM, "#0.00") & " - " & Format(m_rd.PRISAVIA.cs_udlT, "#0.00") & " * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            End If
            C1_FillTableCell(rt, 2, 1, "= " & Format(m_rd.PRISAVIA.cs_VaM, "#0.00 kN/m") & "   (absolute value)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            ' For two spans with iem_flag set, the precomputed Va1 from PRISAVIA is printed
            ' directly. VB names are case-insensitive, so the qualified m_rd.PRISAVIA.Va1 is what
            ' keeps this apart from the class member va1.
            If m_rd.PRISAVIA.noSpans = 2 AndAlso m_rd.PRISAVIA.iem_flag Then
                C1_FillTableCell(rt, 0, 0, "Applied shear ", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(rt, 0, 1, "= " & Format(m_rd.PRISAVIA.Va1, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            Else
                C1_FillTableCell(rt, 0, 0, "Applied shear ", Font_Regular, AlignHorzEnum.Left, 1, 1)
                nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType   ' change nospans for single-span approach
                If nospans = 2 Then
                    If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
                        If m_rd.PRISAVIA.noSpans <> 2 OrElse Not m_rd.PRISAVIA.iem_flag Then
                            ' The formula is display text only, built as [K1·dead + K2·dlcW +
                            ' K2·reinft + K3·ilc/3]·leff. Each load is multiplied by its partial
                            ' safety factor before formatting. The computed shear printed on the
                            ' next row comes from va1, not from this string.
                            C1_FillTableCell(rt, 0, 1, "= [" & Format(K1, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dld * m_rd.PRISAVIA.psf_dead, "#0.00") & "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dlcW * m_rd.PRISAVIA.psf_dead, "#0.00") & "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_reinft * m_rd.PRISAVIA.psf_dead, "#0.00") & " + " & Format(K3, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live, "#0.00") & "/3] * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00") & ll, Font_Regular, AlignHorzEnum.Left, 2, 1)

                        End If
                    End If
                Else
                    If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
                        If m_rd.PRISAVIA.noSpans <> 2 OrElse Not m_rd.PRISAVIA.iem_flag Then
                            C1_FillTableCell(rt, 0, 1, "= [" & Format(K1, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dld * m_rd.PRISAVIA.psf_dead, "#0.00") & "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dlcW * m_rd.PRISAVIA.psf_dead, "#0.00") & "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_reinft * m_rd.PRISAVIA.psf_dead, "#0.00") & " + " & Format(K3, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live, "#0.00") & "/3] * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00") & ll, Font_Regular, AlignHorzEnum.Left, 2, 1)

                        End If
                    End If
                End If
                ' This cell spans a single column, while the formula cell above it spans two.
                C1_FillTableCell(rt, 1, 1, "= " & Format(va1, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            End If
        End If

        Doc.RenderBlock(rt)

        rt = C1_FillTable(Doc, "", Font_Caption2, 7, New String() {"40%", "45%", "15%"})

        ' Cells in this table are placed through a running row counter that starts at 1, with each
        ' printed line advancing rowi.
        Dim rowi As Integer = 1

        C1_FillTableCell(rt, rowi, 0, "Shear strength of decking, pv ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The "#.0" pattern drops the leading zero, so 0.5 prints as ".5 N/mm²".
        C1_FillTableCell(rt, rowi, 1, "= " & Format(m_rd.PRISAVIA.cs_pv, "#.0 N/mm²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        rowi += 1
        C1_FillTableCell(rt, rowi, 0, "Shear resistance, Pv ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(rt, rowi, 1, "= " & Format(m_rd.PRISAVIA.cs_Vr, "#.0 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        rowi += 1

        Doc.RenderBlock(rt)

        rt = C1_FillTable(Doc, "", Font_Caption2, 1, New String() {"40%", "45%", "15%"})
        C1_FillTableCell(rt, 0, 0, "UNITY FACTOR ", Font_Regular, AlignHorzEnum.Left, 1, 1)

        ' This repeats the unequal-span test used for the applied shear. In that case the
        ' precomputed ufs_bb is shown instead of a ratio worked out here.
        If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
            ' two spans deck carried in both orthogonal direction
            ' * [a] * *
            ' ** [b] * *
            ' * [a] * *
            '      etc
            If m_rd.PRISAVIA.ufs_bb > 1 Then
                C1_FillTableCell(rt, 0, 1, "= " & Format(m_rd.PRISAVIA.ufs_bb, "#0.00"), Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
                C1_FillTableCell(rt, 0, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(rt, 0, 1, "= " & Format(m_rd.PRISAVIA.ufs_bb, "#0.00"), Font_Regular, Color.Black, AlignHorzEnum.Center, 1, 1)
                C1_FillTableCell(rt, 0, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
            End If
        Else
            ' The unity factor here is va1 / cs_Vr, recomputed for both the test and the display.
            ' For example, va1 = 6 and cs_Vr = 8 give 0.75, which passes. A ratio of exactly 1
            ' also passes, because only values above 1 fail.
            If va1 / m_rd.PRISAVIA.cs_Vr > 1 Then
                C1_FillTableCell(rt, 0, 1, "= " & Format(va1 / m_rd.PRISAVIA.cs_Vr, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(rt, 0, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(rt, 0, 1, "= " & Format(va1 / m_rd.PRISAVIA.cs_Vr, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(rt, 0, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
            End If

        End If

        Doc.RenderBlock(rt)
    End Sub

    Private Sub csPrntWebCrushingResistanceCheck(ByVal Doc As C1PrintDocument)
        Dim rt As New RenderTable(Doc)
        Dim ss As String

        C1_Caption2(Doc, "WEB CRUSHING RESISTANCE CHECK :", False)

        ' This uses the same three-way position rule as the shear check. Here it is written as
        ' nested Ifs.
        If (m_rd.PRISAVIA.spanType = 1) And (m_rd.PRISAVIA.deck_Prop = 0) Then         ' Exterior support
            C1_Regular(Doc, "*** Check at exterior support ", False, False)
        Else                 ' interior support
            If m_rd.PRISAVIA.deck_Prop <> 0 Then
                C1_Regular(Doc, "*** Check at first interior prop position ", False, False)
            Else
                C1_Regular(Doc, "*** Check at first interior support position ", False, False)
            End If
        End If

        ss = "*** Web Crushing Resistance based on test data"
        ' The test-data note is printed only for the two BS5950 project versions. Even then, the
        ' deck name must start with "CF60" or "CF80". Left returns at most four characters, so
        ' shorter names simply match neither case.
        If m_rd.curProject.version = PRISAVIA.modGLB.curVersion_index.EN_BS5950_85 Or m_rd.curProject.version = PRISAVIA.modGLB.curVersion_index.EN_BS5950_2000 Then

            Select Case Left(m_rd.deckDetails.Name, 4)
                Case "CF60"
                    C1_Caption2(Doc, ss, False)
                Case "CF80"
                    C1_Caption2(Doc, ss, False)
            End Select
        End If

        rt = C1_FillTable(Doc, "", Font_Caption2, 6, New String() {"40%", "45%", "15%"})
        C1_FillTableCell(rt, 0, 0, "Applied reaction ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Unlike the shear check, the full cs_Va is shown here, with no halving for multiple
        ' spans.
        C1_FillTableCell(rt, 0, 1, Format(m_rd.PRISAVIA.cs_Va, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        ' Only the label depends on the deck type and props. With typeofdeck 0 and no prop it
        ' reads as end-diaphragm shear, but cs_Pw is printed in either case.
        If (m_rd.PRISAVIA.typeofdeck = 0) And (m_rd.PRISAVIA.deck_Prop = 0) Then
            C1_FillTableCell(rt, 1, 0, "Shear resistance at end diaphragm, Pw ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(rt, 1, 0, "Web crushing resistance, Pw ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        C1_FillTableCell(rt, 1, 1, Format(m_rd.PRISAVIA.cs_Pw, "#0.00 kN/m"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(rt, 2, 0, "UNITY FACTOR ", Font_Regular, AlignHorzEnum.Left, 1, 1)

        ' The web crushing unity factor comes precomputed as ufs_cc, and only values above 1 are
        ' marked FAIL.
        If m_rd.PRISAVIA.ufs_cc > 1 Then
            C1_FillTableCell(rt, 2, 1, "= " & Format(m_rd.PRISAVIA.ufs_cc, "#0.00"), Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(rt, 2, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
        Else
            C1_FillTableCell(rt, 2, 1, "= " & Format(m_rd.PRISAVIA.ufs_cc, "#0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(rt, 2, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
        End If

        Doc.RenderBlock(rt)
    End Sub
#End Region
End Class
