' Renders the bending part of a decking check into a C1 print document as captions and
' three-column tables of label, formula or value, and PASS/FAIL verdict. Every moment, shear,
' resistance and unity factor comes precomputed from m_rd.PRISAVIA, and this code only formats
' them, with two exceptions: it rescales the resistances, and it computes the web-crushing
' interaction itself. It shares class-level state with the rest of the class. It reads nospans on
' entry to pick the sagging coefficients, may reassign nospans, and then uses the new value to
' decide whether the hogging and interaction sections appear. The coefficients K1 to K3 and the
' shears va1 and va3 are also class-level.
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports System.Drawing.Printing
Imports System.io


Partial Public Class MelneniaBS5950ReportGenerator
  Inherits MelneniaBasicReportGenerator


  ''' <summary>
  ''' Writes the sections in a fixed order: sagging, then hogging, shear interaction and
  ''' web-crushing interaction only when nospans is at least 2, then uplift. Each table is rendered
  ''' before the next one is started.
  ''' </summary>
  Private Sub csPrntBendingCheck(ByVal Doc As C1PrintDocument)
    Dim rgSubTable As C1.C1PrintDocument.RenderTable
    Dim MrP As Single
    Dim MrN As Single
    Dim sr As Integer

    rgSubTable = New C1.C1PrintDocument.RenderTable(Doc)

    Call C1_Caption2(Doc, "BENDING RESISTANCE CHECK :")

    ' The redistribution note appears only for a nonzero percentage. The "0" format rounds to a
    ' whole percent, so 12.6 prints as 13.
    If m_rd.PRISAVIA.cs_pdist <> 0 Then
      Call C1_Regular(Doc, "NOTE: *** a " & Format(m_rd.PRISAVIA.cs_pdist, "0") & "% redistribution of hogging moment is taken based on equilibrium of the continuous decking as the sagging moment does not exceed the design resistance")
    End If


    ' The sagging coefficients are picked from nospans as it stands on entry, set elsewhere in the
    ' class. A single span gets 0.125 for every load. The coefficients only feed the printed
    ' formula text; the moment value printed comes from cs_Map.
    If nospans >= 3 Then
      K1 = 0.08 : K2 = 0.094 : K3 = 0.094
    ElseIf nospans = 2 Then
      K1 = 0.07 : K2 = 0.096 : K3 = 0.096
    Else
      K1 = 0.125 : K2 = 0.125 : K3 = 0.125
    End If

    ' Scales the stored sagging resistance by deck_py / deck_pyR. For example, cs_MrP = 5 with a
    ' ratio of 350/280 gives 6.25 kNm/m.
    MrP = m_rd.PRISAVIA.cs_MrP * m_rd.PRISAVIA.deck_py / m_rd.PRISAVIA.deck_pyR

    Call C1_Caption2(Doc, "SAGGING:")
    ' The columns are label (40%), value (45%) and verdict (15%).
    rgSubTable = C1_FillTable(Doc, "", Font_Caption2, 6, New String() {"40%", "45%", "15%"})

    '*****sagging********************

    If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
      ' This branch is taken for two spans whose lengths differ by more than 0.01. The first row
      ' names where the maximum moment lies, merged across all three columns.
      Call C1_FillTableCell(rgSubTable, 0, 0, "Max applied moment is at " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00") & " m from support in longer span", Font_Regular, , 3)
      Call C1_FillTableCell(rgSubTable, 1, 0, "Max applied moment ", Font_Regular)
      ' When noSpans is 2 and iem_flag is set, the formula row is left out and sr stays 0. noSpans
      ' here is the record field, not the class-level nospans.
      If m_rd.PRISAVIA.noSpans = 2 And m_rd.PRISAVIA.iem_flag Then
      Else
        ' sr = 1 moves the value, resistance and unity rows down one row to make room for the
        ' formula row.
        sr = 1
        Call C1_FillTableCell(rgSubTable, 1, 1, "= " & Format(m_rd.PRISAVIA.cs_RLP, "#0.00") & " * " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00") & " - " &
                            Format(m_rd.PRISAVIA.cs_udlT, "#0.00") & " * " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00") & "^2 / 2", Font_Regular, , 2)
      End If
    Else
      ' In the equal-span case nospans is recomputed as (deck_Prop + 1) * spanType. An unpropped
      ' single span gives 1, a single span with one prop gives 2, and two spans with one prop give
      ' 4. In the unequal case nospans keeps its entry value.
      nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType
      Call C1_FillTableCell(rgSubTable, 0, 0, "Max applied moment ", Font_Regular)

      If nospans = 2 Then
        ' No formula is printed for an unpropped single span longer than 3; only the value row
        ' appears.
        If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
          If m_rd.PRISAVIA.noSpans = 2 And m_rd.PRISAVIA.iem_flag Then
          Else
            ' The formula text applies K2 to both the dlcW and reinft dead-load terms, K1 to dld
            ' and K3 to the ilc live load, all multiplied by deck_leff squared.
            Call C1_FillTableCell(rgSubTable, 0, 1, "= [" & Format(K1, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dld * m_rd.PRISAVIA.psf_dead, "#0.00") &
                              "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dlcW * m_rd.PRISAVIA.psf_dead, "#0.00") &
                              "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_reinft * m_rd.PRISAVIA.psf_dead, "#0.00") &
                              " + " & Format(K3, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live, "#0.00") & "] * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00") & "^2", Font_Regular, , 2)
          End If
        End If
      Else
        ' The branch for every nospans other than 2 prints the same text as the two-span branch;
        ' only the K values chosen earlier differ.
        If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
          If m_rd.PRISAVIA.noSpans = 2 And m_rd.PRISAVIA.iem_flag Then
          Else
            Call C1_FillTableCell(rgSubTable, 0, 1, "= [" & Format(K1, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dld * m_rd.PRISAVIA.psf_dead, "#0.00") &
                              "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dlcW * m_rd.PRISAVIA.psf_dead, "#0.00") &
                              "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_reinft * m_rd.PRISAVIA.psf_dead, "#0.00") &
                               " + " & Format(K3, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live, "#0.00") & "] * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00") & "^2", Font_Regular, , 2)
          End If
        End If
      End If
    End If

    ' The value lands on row 1 + sr. In the equal-span case it sits under the formula, at row 1.
    ' In the unequal case it sits beside the formula on row 2, or on row 1 beside the label when
    ' sr is 0.
    Call C1_FillTableCell(rgSubTable, 1 + sr, 1, "= " & Format(m_rd.PRISAVIA.cs_Map, "#0.00 kNm/m"), Font_Regular)
    Call C1_FillTableCell(rgSubTable, 2 + sr, 0, "Moment resistance, Mc ", Font_Regular)
    Call C1_FillTableCell(rgSubTable, 2 + sr, 1, "= " & Format(MrP, "#0.00 kNm/m"), Font_Regular)
    Call C1_FillTableCell(rgSubTable, 3 + sr, 0, "UNITY FACTOR ", Font_Regular)
    ' The check fails only when the unity factor is strictly above 1, so a factor of exactly 1.00
    ' passes.
    If m_rd.PRISAVIA.ufs_aaP > 1 Then
      Call C1_FillTableCell(rgSubTable, 3 + sr, 1, "= " & Format(m_rd.PRISAVIA.ufs_aaP, "#0.00"), Font_Regular)
      Call C1_FillTableCell(rgSubTable, 3 + sr, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
    Else
      Call C1_FillTableCell(rgSubTable, 3 + sr, 1, "= " & Format(m_rd.PRISAVIA.ufs_aaP, "#0.00"), Font_Regular)
      Call C1_FillTableCell(rgSubTable, 3 + sr, 2, "PASS ", Font_Regular, Color.Blue, AlignHorzEnum.Center)
    End If

    Doc.RenderBlock(rgSubTable)

    '*** sagging complete

    '******hogging********************

    If nospans >= 2 Then
      ' The hogging coefficients overwrite the sagging ones. For nospans = 1 this whole block,
      ' including both interaction checks, is skipped.
      If nospans >= 3 Then
        K1 = 0.1 : K2 = 0.117 : K3 = 0.25
      ElseIf nospans = 2 Then
        K1 = 0.125 : K2 = 0.125 : K3 = 0.25
      End If

      ' The hogging resistance uses the same py / pyR scaling as the sagging one.
      MrN = m_rd.PRISAVIA.cs_MrN * m_rd.PRISAVIA.deck_py / m_rd.PRISAVIA.deck_pyR

      Call C1_Caption2(Doc, "HOGGING:")
      rgSubTable = C1_FillTable(Doc, "", Font_Caption2, 6, New String() {"40%", "45%", "15%"})

      Call C1_FillTableCell(rgSubTable, 0, 0, "Max. applied moment ", Font_Regular)

      If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
        Dim leff As Single = m_rd.PRISAVIA.deck_leff
        ' LL shortens the shorter span by the amount the longer span exceeds deck_leff. For
        ' example, spans of 3 and 2.5 with leff = 3.1 give LL = 2.6, LG = 3.1 and LS = 2.6.
        Dim LL As Single = Math.Min(m_rd.PRISAVIA.span1, m_rd.PRISAVIA.span2) + (leff - Math.Max(m_rd.PRISAVIA.span1, m_rd.PRISAVIA.span2))
        Dim LG As Single = Math.Max(leff, LL)
        Dim LS As Single = Math.Min(leff, LL)

        ' lloadd is the total load less two thirds of the live load, and it is applied to the
        ' shorter span in the printed expression.
        Dim lloadd As Single = 2 * m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live / 3
        lloadd = m_rd.PRISAVIA.cs_udlT - lloadd

        ' The printed expression is the two-span support moment (w1·L1³ + w2·L2³) / 8 / (L1 + L2).
        ' Its value on the next row is cs_Man.
        Call C1_FillTableCell(rgSubTable, 0, 1, "= [" & Format(m_rd.PRISAVIA.cs_udlT, "#0.00") & " * " & Format(LG, "#0.00") & "^3 + " & Format(lloadd, "#0.00") & " * " & Format(LS, "#0.00") _
         & "^3] / 8 / (" & Format(LG, "#0.00") & " + " & Format(LS, "#0.00") & ")", Font_Regular)
        Call C1_FillTableCell(rgSubTable, 1, 1, "= " & Format(m_rd.PRISAVIA.cs_Man, "#0.00 kNm/m"), Font_Regular)
      Else
        ' For two equal spans no hogging formula is printed, only the cs_ManW value on row 1.
        If nospans = 2 Then
          If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
          End If
        Else
          If Not (m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 And m_rd.PRISAVIA.span > 3) Then
            ' In this text the live-load term is written as K3 times the live load over 3.
            Call C1_FillTableCell(rgSubTable, 0, 1, "= [" & Format(K1, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dld * m_rd.PRISAVIA.psf_dead, "#0.00") &
                            "  + " & Format(K2, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_dlcW * m_rd.PRISAVIA.psf_dead, "#0.00") &
                            " + " & Format(K3, "#0.000") & " * " & Format(m_rd.PRISAVIA.lLoad_ilc * m_rd.PRISAVIA.psf_live, "#0.00") & "/ 3] * " & Format(m_rd.PRISAVIA.deck_leff, "#0.00") & "^2", Font_Regular)
          End If
        End If


        ' Equal spans always report cs_ManW, whether or not a formula row was printed above it.
        Call C1_FillTableCell(rgSubTable, 1, 1, "= " & Format(m_rd.PRISAVIA.cs_ManW, "#0.00 kNm/m"), Font_Regular)
      End If

      Call C1_FillTableCell(rgSubTable, 2, 0, "Moment resistance, Mc ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 2, 1, "= " & Format(MrN, "#0.00 kNm/m"), Font_Regular)
      Call C1_FillTableCell(rgSubTable, 3, 0, "UNITY FACTOR ", Font_Regular)
      ' As in sagging, only a factor strictly above 1 fails.
      If m_rd.PRISAVIA.ufs_aaN > 1 Then
        Call C1_FillTableCell(rgSubTable, 3, 1, "= " & Format(m_rd.PRISAVIA.ufs_aaN, "#0.00"), Font_Regular)
        Call C1_FillTableCell(rgSubTable, 3, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
      Else
        Call C1_FillTableCell(rgSubTable, 3, 1, "= " & Format(m_rd.PRISAVIA.ufs_aaN, "#0.00"), Font_Regular)
        Call C1_FillTableCell(rgSubTable, 3, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center)
      End If

      Doc.RenderBlock(rgSubTable)
      '**hogging complete

      '****interaction shear and moment******

      rgSubTable = C1_FillTable(Doc, "INTERACTION OF BENDING MOMENT AND SHEAR :", Font_Caption2, 15, New String() {"40%", "45%", "15%"})
      Dim pr As Integer, ufs_v1 As Single

      ' pr is a row cursor. The optional second note pushes every later row down by one.
      pr = 0


      ' The header names the check position from spanType and deck_Prop: an exterior support, the
      ' first prop, or the first interior support. A second row is added when redistribution is
      ' nonzero.
      If m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 Then
        If m_rd.PRISAVIA.cs_pdist <> 0 Then
          Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 1: *** Check at exterior support ", Font_Regular, , 3)
          pr = pr + 1
          Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 2: *** a " & Format(m_rd.PRISAVIA.cs_pdist, "0") & "% redistribution of hogging moment is taken based on equilibrium of the continuous decking as the sagging moment does not exceed the design resistance", Font_Regular, , 3)
        Else
          Call C1_FillTableCell(rgSubTable, pr, 0, "*** Check at exterior support ", Font_Regular, , 3)
        End If
      Else
        If m_rd.PRISAVIA.deck_Prop <> 0 Then
          If m_rd.PRISAVIA.cs_pdist <> 0 Then
            Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 1: *** Check at first interior prop position ", Font_Regular, , 3)
            pr = pr + 1
            Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 2: *** a " & Format(m_rd.PRISAVIA.cs_pdist, "0") & "% redistribution of hogging moment is taken based on equilibrium of the continuous decking as the sagging moment does not exceed the design resistance", Font_Regular, , 3)
          Else
            Call C1_FillTableCell(rgSubTable, 0, 0, "*** Check at first interior prop position ", Font_Regular, , 3)
          End If
        Else
          If m_rd.PRISAVIA.cs_pdist <> 0 Then
            Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 1: *** Check at first interior support position ", Font_Regular, , 3)
            pr = pr + 1
            Call C1_FillTableCell(rgSubTable, pr, 0, "NOTE 2: *** a " & Format(m_rd.PRISAVIA.cs_pdist, "0") & "% redistribution of hogging moment is taken based on equilibrium of the continuous decking as the sagging moment does not exceed the design resistance", Font_Regular, , 3)
          Else
            Call C1_FillTableCell(rgSubTable, pr, 0, "*** Check at first interior support position ", Font_Regular, , 3)
          End If
        End If
      End If

      ' The verdict uses the stored ufs_dd. The squared-ratio rows below only display how it is
      ' formed; they are not recomputed here.
      ufs_v1 = m_rd.PRISAVIA.ufs_dd
      pr = pr + 1
      Call C1_FillTableCell(rgSubTable, pr, 0, "Applied shear ", Font_Regular)
      If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
        ' For unequal spans the applied shear is cs_VaM. Otherwise it is the class-level va3 for
        ' two spans, or va1 for any other count.
        Call C1_FillTableCell(rgSubTable, pr, 1, Format(m_rd.PRISAVIA.cs_VaM, "#0.00 kN/m"), Font_Regular)
      Else

        If nospans = 2 Then
          Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(va3, "#0.00 kN/m"), Font_Regular)
        Else
          Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(va1, "#0.00 kN/m"), Font_Regular)
        End If
      End If

      pr = pr + 1
      Call C1_FillTableCell(rgSubTable, pr, 0, "Shear resistance, Pv ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(m_rd.PRISAVIA.cs_Vr, "#0.00 kN/m"), Font_Regular)

      pr = pr + 1
      Call C1_FillTableCell(rgSubTable, pr, 0, "Applied moment ", Font_Regular)
      ' The applied moment shown matches the one reported in the hogging table for the same span
      ' layout.
      If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
        Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(m_rd.PRISAVIA.cs_Man, "#0.00 kNm/m"), Font_Regular)
      Else
        Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(m_rd.PRISAVIA.cs_ManW, "#0.00 kNm/m"), Font_Regular)
      End If

      pr = pr + 1
      Call C1_FillTableCell(rgSubTable, pr, 0, "Moment resistance, Mc ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(MrN, "#0.00 kNm/m"), Font_Regular)

      pr = pr + 1
      Call C1_FillTableCell(rgSubTable, pr, 0, "UNITY FACTOR ", Font_Regular)
      If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
        ' The text shows the sum of (V / Pv)² and (M / Mc)². For example, 0.6² + 0.7² = 0.85.
        Call C1_FillTableCell(rgSubTable, pr, 1, "= [" & Format(m_rd.PRISAVIA.cs_VaM, "#0.00") & "/" & Format(m_rd.PRISAVIA.cs_Vr, "#0.00") & "]^2  + [" & Format(m_rd.PRISAVIA.cs_Man, "#0.00") & "/" & Format(MrN, "#0.00") & "]^2", Font_Regular)
      Else
        If nospans = 2 Then
          Call C1_FillTableCell(rgSubTable, pr, 1, "= [" & Format(va3, "#0.00") & "/" & Format(m_rd.PRISAVIA.cs_Vr, "#0.00") & "]^2  + [" & Format(m_rd.PRISAVIA.cs_ManW, "#0.00") & "/" & Format(MrN, "#0.00") & "]^2", Font_Regular)
        Else
          Call C1_FillTableCell(rgSubTable, pr, 1, "= [" & Format(va1, "#0.00") & "/" & Format(m_rd.PRISAVIA.cs_Vr, "#0.00") & "]^2  + [" & Format(m_rd.PRISAVIA.cs_ManW, "#0.00") & "/" & Format(MrN, "#0.00") & "]^2", Font_Regular)
        End If
      End If

      pr = pr + 1

      ' The interaction fails only above 1.
      If ufs_v1 > 1 Then
        Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(ufs_v1, "#0.00"), Font_Regular)
        Call C1_FillTableCell(rgSubTable, pr, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
      Else
        Call C1_FillTableCell(rgSubTable, pr, 1, "= " & Format(ufs_v1, "#0.00"), Font_Regular)
        Call C1_FillTableCell(rgSubTable, pr, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center)
      End If

      Doc.RenderBlock(rgSubTable)

      '**interaction shear and moment*************

      '**interaction moment and web crushing

      rgSubTable = C1_FillTable(Doc, "INTERACTION OF BENDING MOMENT AND WEB CRUSHING :", Font_Caption2, 10, New String() {"40%", "45%", "15%"})

      ' Row 1 is filled only when the redistribution note applies. The data rows start at row 2 in
      ' every case, so they never move.
      If m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 Then
        Call C1_FillTableCell(rgSubTable, 0, 0, "*** Check at exterior support ", Font_Regular, , 3)
      Else
        If m_rd.PRISAVIA.deck_Prop <> 0 Then
          Call C1_FillTableCell(rgSubTable, 0, 0, "*** Check at first interior prop position ", Font_Regular, , 3)
        Else
          If m_rd.PRISAVIA.cs_pdist <> 0 Then
            Call C1_FillTableCell(rgSubTable, 0, 0, "NOTE 1: *** Check at first interior support position ", Font_Regular, , 3)
            Call C1_FillTableCell(rgSubTable, 1, 0, "NOTE 2: *** a " & Format(m_rd.PRISAVIA.cs_pdist, "0") & "% redistribution of hogging moment is taken based on equilibrium of the continuous decking as the sagging moment does not exceed the design resistance", Font_Regular, , 3)
          Else
            Call C1_FillTableCell(rgSubTable, 0, 0, "*** Check at first interior support position ", Font_Regular, , 3)
          End If
        End If
      End If

      ' The web-crushing interaction is computed here rather than read from a stored field, as M /
      ' Mc + R / Pw. For example, 4/5 + 10/25 = 1.20.
      ufs_v1 = m_rd.PRISAVIA.cs_ManW / MrN + m_rd.PRISAVIA.cs_VaW / m_rd.PRISAVIA.cs_Pw
      Call C1_FillTableCell(rgSubTable, 2, 0, "Applied reaction ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 2, 1, "= " & Format(m_rd.PRISAVIA.cs_VaW, "#0.00 kN/m"), Font_Regular)

      Call C1_FillTableCell(rgSubTable, 3, 0, "Web crushing resistance, Pw ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 3, 1, "= " & Format(m_rd.PRISAVIA.cs_Pw, "#0.00 kN/m"), Font_Regular)

      Call C1_FillTableCell(rgSubTable, 4, 0, "Applied moment ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 4, 1, "= " & Format(m_rd.PRISAVIA.cs_ManW, "#0.00 kNm/m"), Font_Regular)

      Call C1_FillTableCell(rgSubTable, 5, 0, "Moment resistance, Mc ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 5, 1, "= " & Format(MrN, "#0.00 kNm/m"), Font_Regular)
      Call C1_FillTableCell(rgSubTable, 6, 0, "UNITY FACTOR ", Font_Regular)
      Call C1_FillTableCell(rgSubTable, 6, 1, "= [" & Format(m_rd.PRISAVIA.cs_VaW, "#0.00") & "/" & Format(m_rd.PRISAVIA.cs_Pw, "#0.00") & " + " & Format(m_rd.PRISAVIA.cs_ManW, "#0.00") & "/" & Format(MrN, "#0.00") & "]", Font_Regular)
      ' The limit for this interaction is 1.25, so 1.20 passes and exactly 1.25 also passes.
      If ufs_v1 > 1.25 Then
        Call C1_FillTableCell(rgSubTable, 7, 1, "= " & Format(ufs_v1, "#0.00") & " > 1.25", Font_Regular)
        Call C1_FillTableCell(rgSubTable, 7, 2, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center)
      Else
        Call C1_FillTableCell(rgSubTable, 7, 1, "= " & Format(ufs_v1, "#0.00") & " < 1.25", Font_Regular)
        Call C1_FillTableCell(rgSubTable, 7, 2, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center)
      End If

      Doc.RenderBlock(rgSubTable)
    End If

    ' A fresh table is built for the uplift rows, which only unequal two spans fill.
    rgSubTable = C1_FillTable(Doc, "", Font_Caption2, 10, New String() {"40%", "45%", "15%"})

    '**interaction moment and web crushing complete
    If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
      Call C1_FillTableCell(rgSubTable, 0, 0, "UPLIFT :", Font_Regular)
      ' A negative cs_RcUP is taken as uplift and printed. Zero or a positive value prints NONE.
      If m_rd.PRISAVIA.cs_RcUP < 0 Then
        Call C1_FillTableCell(rgSubTable, 1, 0, "Uplift force", Font_Regular)
        Call C1_FillTableCell(rgSubTable, 1, 1, "= " & Format(m_rd.PRISAVIA.cs_RcUP, "0.00 kN/m"), Font_Regular)
      Else
        Call C1_FillTableCell(rgSubTable, 1, 0, "Uplift force", Font_Regular)
        Call C1_FillTableCell(rgSubTable, 1, 1, "= NONE", Font_Regular)
      End If

    End If

    ' The table is rendered whether or not any uplift rows were filled.
    Doc.RenderBlock(rgSubTable)
  End Sub

End Class
