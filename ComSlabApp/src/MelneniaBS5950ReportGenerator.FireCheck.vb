' Renders the BS 5950 fire resistance section of a slab calculation report into a C1PrintDocument.
' It reads fire values that are already stored on m_rd.PRISAVIA and writes them row by row into
' tables built with the outputBase helpers, using jj as the running row index. There are three
' outcomes: a note for ground floors in the v4donly version, a note when the fire period is 30, or
' the full check. The full check varies by deck type and version for the effective span working,
' and by Out_fibre for either a moment check or the fibre tables. Every full-check path ends with
' an uplift table.
Option Strict Off
Option Explicit On
Imports C1.C1PrintDocument
Imports C1.Win.C1PrintPreview
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports PRISAVIA
Imports GLib.GlobalProcedures


Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator


#Region "Fire Resistance Check"

    ''' <summary>
    ''' Writes the BS 5950 fire resistance check into Doc. It uses values already held on m_rd.PRISAVIA
    ''' and recomputes only the displayed sums and the unity factor. It also changes PRISAVIA.span,
    ''' PRISAVIA.conType and, on one branch, PRISAVIA.spanType, so later readers see those changes.
    ''' </summary>
    Private Sub nsPrntFireResistanceCheck(ByVal Doc As C1PrintDocument)
        Dim table As RenderTable = New RenderTable(Doc)

        ' jj is shared, so it is reset for this table. Each row is written only after jj has been
        ' advanced, so the first content row is 1, not 0.
        jj = 0
        ' Column 0 holds the labels, column 1 the working and values, and column 2 (10%) only the
        ' PASS/FAIL verdict.
        table = outputBase.C1_FillTable(Doc, "FIRE RESISTANCE CHECK :", outputBase.Font_Caption2, 30, {"40%", "50%", "10%"})
        ' This changes the shared PRISAVIA.span. For a two-span slab it takes the longer span, e.g.
        ' span1 4.2 and span2 3.6 give 4.2; otherwise it takes span1.
        If m_rd.PRISAVIA.spanType = 2 Then m_rd.PRISAVIA.span = System.Math.Max(m_rd.PRISAVIA.span1, m_rd.PRISAVIA.span2) Else m_rd.PRISAVIA.span = m_rd.PRISAVIA.span1
        jj = jj + 1
        ' On this path and the next one the table holds a single note and is rendered straight
        ' away, so neither the moment check nor the uplift table appears.
        If m_rd.curProject.version = curVersion_index.v4donly And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            outputBase.C1_FillTableCell(table, jj, 0, "Not required for ground floors.", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Doc.RenderBlock(table)
        ElseIf m_rd.PRISAVIA.fire_prd = 30 Then
            outputBase.C1_FillTableCell(table, jj, 0, "No fire check required.  All slabs have at least 30 minutes fire resistance", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Doc.RenderBlock(table)
        Else
            Dim FIL1 As Single
            Dim FIL2 As Single
            Dim SLW As Single
            Dim clearSpan As Single
            ' These are taken as stored, not recalculated. FIL1 + FIL2 is the only load sum worked
            ' out in this routine.
            FIL1 = m_rd.PRISAVIA.fire_FIL1
            FIL2 = m_rd.PRISAVIA.fire_FIL2
            SLW = m_rd.PRISAVIA.fire_SLW
            clearSpan = m_rd.PRISAVIA.fire_clearSpan
            jj = jj + 1
            ' A temporary deck gets a conType derived from spanType. A spanType of 1 gives 1, and
            ' any other value (2, 0, 3 and so on) gives 2.
            If m_rd.PRISAVIA.typeofdeck = deckType.temporary Then
                Select Case m_rd.PRISAVIA.spanType
                    Case 1 : m_rd.PRISAVIA.conType = 1 '// single span
                    Case Else : m_rd.PRISAVIA.conType = 2 '// multi-span we always use partial fixity for conservatism.
                End Select
                ' The last two arguments span the note across all three columns, as for the other
                ' full-width notes.
                If m_rd.PRISAVIA.conType = 2 Then
                    outputBase.C1_FillTableCell(table, jj, 0, "*** NOTE: Partial fixity assumed at supports", outputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
                End If
                jj = jj + 1
                ' Only the rule is printed on this branch. No candidate values follow item 2, and
                ' the result comes from fire_Leff further down.
                outputBase.C1_FillTableCell(table, jj, 0, "Effective span in fire, is the smaller of ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                jj = jj + 1
                outputBase.C1_FillTableCell(table, jj, 0, "1) c/c of supports ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                ' The "#.00" format drops a leading zero, so a span of 0.85 would print as ".85
                ' m". Spans of 1 m or more print as usual, e.g. "4.20 m".
                outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.span, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                jj = jj + 1
                If m_rd.PRISAVIA.conType = 2 Then
                    outputBase.C1_FillTableCell(table, jj, 0, "2) clear span + support width / 2 + bearing width / 2 ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                Else
                    outputBase.C1_FillTableCell(table, jj, 0, "2) clear span + bearing width", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                End If
            Else
                ' Non-temporary decks outside the v4donly version show two candidates in metres.
                ' Here span is in metres and supwidth in millimetres, hence the /1000. For
                ' example, span 4.20 and supwidth 100 give 4.10 m and 4.05 m.
                If m_rd.curProject.version <> curVersion_index.v4donly Then
                    outputBase.C1_FillTableCell(table, jj, 0, "Effective span in fire, is the greater of ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "1) c/c suppports - support width", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.span, "#0.00 ") + " - " & Format(m_rd.PRISAVIA.supwidth, "0") & " / 1000", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.span - m_rd.PRISAVIA.supwidth / 1000.0!, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "2) c/c supports - 150", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.span, "#0.00 ") + " - 150 / 1000", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    ' In VB, / always divides as floating point, so 150 / 1000 is 0.15 and not 0.
                    ' With span 4.20 this prints "4.05 m".
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.span - 150 / 1000, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                Else
                    ' Because the outer Else is reached only when version is v4donly, this test
                    ' holds whenever it is evaluated.
                    If m_rd.curProject.version = curVersion_index.v4donly Then
                        outputBase.C1_FillTableCell(table, jj, 0, "Clear span", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                        outputBase.C1_FillTableCell(table, jj, 1, Format(clearSpan, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                        jj = jj + 1
                        ' spanType is forced to 2 here, so the lesser-of branch below always runs
                        ' on this path. The change persists on PRISAVIA for everything that reads
                        ' spanType later, including the continuity note further down.
                        m_rd.PRISAVIA.spanType = 2
                        If m_rd.PRISAVIA.spanType <> 1 Then
                            outputBase.C1_FillTableCell(table, jj, 0, "Effective span in fire, is the lesser of ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            jj = jj + 1
                            outputBase.C1_FillTableCell(table, jj, 0, "1) Clear span + support width / 2", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            ' The supwidth half is printed in millimetres, while the total divides
                            ' by 2000 to give metres in one step. For example, clearSpan 3.80 and
                            ' supwidth 100 show "3.80 + 50 / 1000" and "= 3.85 m".
                            outputBase.C1_FillTableCell(table, jj, 1, Format(clearSpan, "#0.00 ") + " + " & Format(m_rd.PRISAVIA.supwidth / 2.0!, "#0") & " / 1000", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            jj = jj + 1
                            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(clearSpan + m_rd.PRISAVIA.supwidth / 2000.0!, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            jj = jj + 1
                            outputBase.C1_FillTableCell(table, jj, 0, "2) Clear span + slab depth / 2", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            jj = jj + 1
                            ' The same pattern applies to slab depth. With clearSpan 3.80 and
                            ' slab_h 140 the rows read "3.80 + 70 / 1000" and "= 3.87 m".
                            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(clearSpan, "#0.00 ") + " + " & Format(m_rd.PRISAVIA.slab_h / 2.0!, "#0") & " / 1000", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                            jj = jj + 1
                            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(clearSpan + m_rd.PRISAVIA.slab_h / 2000.0!, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                        End If
                    End If
                End If
            End If
            ' The span shown as the result is the stored fire_Leff. No candidate printed above is
            ' compared or chosen here, so the figure depends entirely on the earlier design step.
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 0, "i.e effective span in fire ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Leff, "#.00 m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 0, "Fire dead load", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' This row lists the five dead-load components as text. The total on the next row is
            ' the stored SLW and is not summed from them here.
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.lLoad_dld, "#0.00") + " + " & Format(m_rd.PRISAVIA.lLoad_dlc, "#0.00") + " + " & Format(m_rd.PRISAVIA.lLoad_scs, "#0.00") + " + " & Format(m_rd.PRISAVIA.lLoad_sfi, "#0.00") + " + " & Format(m_rd.PRISAVIA.lLoad_ssd, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(SLW, "#.00 kN/m²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 0, "Non-permanent fire imposed load", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The non-permanent part is displayed as psf_FIRE × fire_Pro × lLoad_ilo. The result
            ' row shows the stored FIL1.
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.psf_FIRE, "#0.00") + " * " & Format(m_rd.PRISAVIA.fire_Pro, "#0.0#") + " *" & Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(FIL1, "0.0# kN/m²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 0, "Permanent fire imposed load", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The permanent part is the rest of the imposed load plus lLoad_ilp, i.e. (1 −
            ' fire_Pro) × ilo + ilp. The result row shows the stored FIL2.
            outputBase.C1_FillTableCell(table, jj, 1, "= (1 - " & Format(m_rd.PRISAVIA.fire_Pro, "#0.0#") + ") *" & Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00") + " + " & Format(m_rd.PRISAVIA.lLoad_ilp, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(FIL2, "#.00 kN/m²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            outputBase.C1_FillTableCell(table, jj, 0, "Fire imposed load", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(FIL1, "#0.00") + " + " & Format(FIL2, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            ' This sum is computed at print time. For example, FIL1 0.80 and FIL2 2.70 give "3.50
            ' kN/m²".
            outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(FIL1 + FIL2, "#.00 kN/m²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            jj = jj + 1
            ' The note appears when either side has additional line loads. jj is still advanced
            ' afterwards, so a blank row is left when there are none.
            If m_rd.PRISAVIA.NUMALL > 0 Or m_rd.PRISAVIA.NUMALR > 0 Then
                outputBase.C1_FillTableCell(table, jj, 0, "*** NOTE: All additional line loads are considered at a partial safety factor of 1.0 (see page 1 for details) ***", outputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
            End If
            jj = jj + 1
            ' Out_fibre selects the output. False leads to the free-moment and resistance check
            ' with a unity factor. True leads to the fibre tables, the continuity note and the
            ' concentrated loading check.
            If m_rd.PRISAVIA.Out_fibre = False Then
                outputBase.C1_FillTableCell(table, jj, 0, "Fire free moment ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                ' With no line loads the simply supported wL²/8 working is shown. For example, SLW
                ' 3.00, fire imposed 3.50 and Leff 4.00 give 0.125 × 6.50 × 16 = 13.00. The value
                ' printed is still the stored fire_Ma. With line loads only fire_Ma and its
                ' position fire_MposMax are printed.
                If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
                    outputBase.C1_FillTableCell(table, jj, 1, "= 0.125 * ( " & Format(SLW, "#0.00") + " + " & Format(FIL1 + FIL2, "#0.00") + " ) * " & Format(m_rd.PRISAVIA.fire_Leff, "#0.00") + "^2", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Ma, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                Else
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Ma, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 1, "( at " & Format(m_rd.PRISAVIA.fire_MposMax, "#0.00 m") + " from Left Hand Support )", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                End If
                jj = jj + 1
                ' conType here was set above only for temporary deck. For other deck types it is
                ' whatever PRISAVIA already held.
                If m_rd.PRISAVIA.typeofdeck = deckType.temporary And m_rd.PRISAVIA.conType = 2 Then
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, sagging", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Msag, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, hogging", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Mhog, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, Mr ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    ' The combination is printed as text only. For example, Msag 10.00 and Mhog
                    ' 8.00 read as "10.00 + 0.45 * 8.00", which is 13.60 when fire_Mr agrees.
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Msag, "#0.00") & " + 0.45 * " & Format(m_rd.PRISAVIA.fire_Mhog, "#0.00") + "  *** for end span", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                ElseIf m_rd.PRISAVIA.fire_Meth <> 2 Then
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, sagging", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Msag, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, Mr", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                Else
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, sagging", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Msag, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, hogging", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Mhog, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 0, "Moment resistance, Mr ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Msag, "#0.00") & " + 0.45 * " & Format(m_rd.PRISAVIA.fire_Mhog, "#0.00") + "  *** for end span", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    jj = jj + 1
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                End If
                jj = jj + 1
                outputBase.C1_FillTableCell(table, jj, 0, "UNITY FACTOR ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                ' The unity factor is computed here as fire_Ma / fire_Mr. Only a value strictly
                ' above 1.0 fails, shown in red, so exactly 1.00 passes. For example, 13.00 /
                ' 13.60 prints 0.96 PASS.
                If m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr > 1.0 Then
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr, "#0.00"), outputBase.Font_Regular, Color.Red, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 2, "FAIL", outputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
                Else
                    outputBase.C1_FillTableCell(table, jj, 1, "= " & Format(m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, jj, 2, "PASS", outputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
                End If
                Doc.RenderBlock(table)
            ElseIf m_rd.PRISAVIA.Out_fibre = True Then
                ' On the fibre path the heading table is rendered first, so that the separately
                ' produced tables follow it in the document. Those tables appear only for fibre
                ' reinforcement within the maximum fire period.
                Doc.RenderBlock(table)
                If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.rtFibre And m_rd.PRISAVIA.fire_prd <= m_rd.PRISAVIA.fire_prdmax Then
                    If m_rd.PRISAVIA.OutputBendingDeflectionTable Then
                        nsPrintTableBMomentDProfiles(Doc)
                    End If
                    nsPrintTableSupportReactions(Doc)
                    nsPrintTableUF(Doc)
                End If
                ' This single-column table is filled at fixed rows 0 and 1 and does not use jj.
                ' When no note applies it is rendered empty.
                table = outputBase.C1_FillTable(Doc, "", outputBase.Font_Caption2, 3, {"100%"})
                ' VB evaluates And before Or, so the note applies to a non-single span when either
                ' span is below 3000 with span / slab_h under 16. For example, span1 2800 with
                ' slab_h 200 gives a ratio of 14, which shows the note.
                If m_rd.PRISAVIA.spanType <> 1 And (m_rd.PRISAVIA.out_Fire_Span1 < 3000 And m_rd.PRISAVIA.out_Fire_Span1 / m_rd.PRISAVIA.slab_h < 16 Or m_rd.PRISAVIA.out_Fire_Span2 < 3000 And m_rd.PRISAVIA.out_Fire_Span2 / m_rd.PRISAVIA.slab_h < 16) Then
                    outputBase.C1_FillTableCell(table, 0, 0, "NB: Continuity at the supports has been ignored in the fire design of this slab. However, this does ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 1, 0, "not affect the method of construction.", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                End If
                ' When there are line loads the continuity table is rendered here and the variable
                ' is reused for the concentrated loading table. The render after this block then
                ' outputs that table, so each table is rendered exactly once.
                If m_rd.PRISAVIA.NUMALL <> 0 Or m_rd.PRISAVIA.NUMALR <> 0 Then
                    Doc.RenderBlock(table)
                    table = outputBase.C1_FillTable(Doc, "Concentrated Loading :", outputBase.Font_Caption2, 10, {"40%", "50%", "10%"})
                    outputBase.C1_FillTableCell(table, 0, 0, "Force in steel deck ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 0, 1, "= " & Format(m_rd.PRISAVIA.out_Fire_Force, "#0.00 kN/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

                    outputBase.C1_FillTableCell(table, 1, 0, "Applied shear ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 1, 1, "= " & Format(m_rd.PRISAVIA.out_Fire_FBond, "#0.000 N/mm²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 2, 0, "Shear bond capacity ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 2, 1, "= " & Format(m_rd.PRISAVIA.Fbond_Lim, "#0.000 N/mm²"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    outputBase.C1_FillTableCell(table, 3, 0, "UNITY FACTOR ", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                    ' The bond unity factor is the stored out_Fire_UF_bond and is not recomputed.
                    ' As with the moment check, only a value above 1 fails.
                    If m_rd.PRISAVIA.out_Fire_UF_bond > 1 Then
                        outputBase.C1_FillTableCell(table, 3, 1, "= " & Format(m_rd.PRISAVIA.out_Fire_UF_bond, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                        outputBase.C1_FillTableCell(table, 3, 2, "FAIL", outputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
                    Else
                        outputBase.C1_FillTableCell(table, 3, 1, "= " & Format(m_rd.PRISAVIA.out_Fire_UF_bond, "#0.00"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                        outputBase.C1_FillTableCell(table, 3, 2, "PASS", outputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
                    End If
                End If
                Doc.RenderBlock(table)
            End If

            ' The uplift table is built on both Out_fibre paths. fire_upLift −1 gives the
            ' equal-spans note, 0 gives the zero-uplift note and a positive value gives the force.
            ' Any other negative value adds no text, but the table is still rendered.
            table = outputBase.C1_FillTable(Doc, "", outputBase.Font_Caption2, 10, {"40%", "50%", "10%"})
            If m_rd.PRISAVIA.fire_upLift = -1 Then
                outputBase.C1_FillTableCell(table, 0, 0, "As spans are approximately equal, no check on uplift at an external support has been made", outputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
            ElseIf m_rd.PRISAVIA.fire_upLift = 0 Then
                outputBase.C1_FillTableCell(table, 0, 0, "Uplift force assessed as zero", outputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
            ElseIf m_rd.PRISAVIA.fire_upLift > 0 Then
                outputBase.C1_FillTableCell(table, 0, 0, "Uplift force", outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                outputBase.C1_FillTableCell(table, 0, 1, "= " & Format(m_rd.PRISAVIA.fire_upLift, "##0.0 kN/m"), outputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If
            Doc.RenderBlock(table)
        End If
    End Sub

#End Region

End Class
