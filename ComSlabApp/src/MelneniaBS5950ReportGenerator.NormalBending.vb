' Builds the bending resistance section of a printed slab calculation as a three-column table of
' label, working or value, and verdict. It reads every figure from the stored results in
' m_rd.PRISAVIA. Rows are placed by the shared row counter jj, which is advanced after each row.
' Some rows show a formula with its numbers and then put the result on the next row. The table
' ends with a unity factor marked PASS or FAIL, and it is added to the document only once every
' row is filled.
Imports C1.C1PrintDocument
Imports C1.C1Excel
Imports C1.C1PrintDocument.Style
Imports C1.C1Pdf
Imports Infragistics.Win.UltraWinGrid
Imports Sci
Imports Sci.SciMath.FormulaParser
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports C1.Win.C1PrintPreview
Imports Infragistics.Win.UltraWinToolbars
Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Prints the bending resistance rows from values already held in m_rd.PRISAVIA; nothing is
    ''' recalculated here, so printed workings must stay consistent with those stored results.
    ''' </summary>
    Private Sub nsPrntBendingResistanceCheck(Doc As C1PrintDocument)
        Dim tbl As RenderTable = New RenderTable(Doc)
        Dim bar_apm As Single = m_rd.PRISAVIA.bar_apm
        Dim sMID As String = ""

        ' jj is a shared field, not a local, so it must be reset here or the rows would continue
        ' from wherever an earlier section left it.
        jj = 0

        ' The column widths give 40% to the label, 50% to the working or value and 10% to the
        ' verdict.
        tbl = C1_FillTable(Doc, "BENDING RESISTANCE CHECK :", Font_Caption2, 30, {"40%", "50%", "10%"})

        C1_FillTableCell(tbl, jj, 0, "Applied bending moment ", Font_Regular)
        ' When both counts are zero, the moment is printed as the simple-span formula 0.125 * w *
        ' L^2, where w sums the factored dead and live loads. For example, w = 10 and L = 3 gives
        ' 0.125 * 10 * 9 = 11.25 kNm/m. Otherwise only the stored moment and where it occurs are
        ' printed.
        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(tbl, jj, 1, "= 0.125 * " & Format(m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_dld) + m_rd.PRISAVIA.psf_live * (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) + m_rd.PRISAVIA.psf_dead * (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd), "#0.00") & " * " & Format(m_rd.PRISAVIA.slab_Leff, "#0.00") & "^2", Font_Regular)
            jj = jj + 1
            C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Map, "#0.00 kNm/m"), Font_Regular)
        Else
            C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_Map, "#0.00 kNm/m") & "  *** at " & Format(m_rd.PRISAVIA.ns_MposMax, "#0.00 m") & " from Left Hand Support", Font_Regular)
        End If

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Depth of concrete stress block", Font_Regular)
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_dc, "#0.00 mm"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "NOTE: depth of concrete in compression may be limited to 0.45 ds", Font_Regular, , 3)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Tension in decking", Font_Regular)
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_fdeck, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Tension in bar reinforcement", Font_Regular)
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_Fbar, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Depth to position of resultant tension", Font_Regular)
        ' This is the force-weighted average of the bar and decking depths. For example, Fbar =
        ' 100 at db = 80 and fdeck = 300 at dd = 120 gives (8000 + 36000) / 400 = 110 mm.
        C1_FillTableCell(tbl, jj, 1, "= (" & Format(m_rd.PRISAVIA.deck_Fbar, "0.0") & " * " & Format(m_rd.PRISAVIA.deck_db, "#.0") & " + " & Format(m_rd.PRISAVIA.deck_fdeck, "#.0") & " * " & Format(m_rd.PRISAVIA.deck_dd, "#.0") & ") / (" & Format(m_rd.PRISAVIA.deck_Fbar, "0.0") & " + " & Format(m_rd.PRISAVIA.deck_fdeck, "#.0") & ")", Font_Regular)
        jj = jj + 1
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_ds_m, "#0.00 mm"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Lever arm", Font_Regular)
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_z, "#0.00 mm"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "NOTE: lever arm may be limited to 0.95 ds", Font_Regular, , 3)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Compression in concrete", Font_Regular)
        jj = jj + 1
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_Fcon, "#0.00 kN/m"), Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "Moment resistance", Font_Regular)
        ' Dividing by 1000 turns kN·mm into kNm. For example, 500 kN/m times a 100 mm lever arm
        ' gives 50 kNm/m.
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.deck_Fcon, "#0.00") & " * " & Format(m_rd.PRISAVIA.deck_z, "#0.00") & "/1000", Font_Regular)
        jj = jj + 1
        C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.ns_MrP, "#0.00 kNm/m") & sMID, Font_Regular)

        jj = jj + 1
        C1_FillTableCell(tbl, jj, 0, "UNITY FACTOR ", Font_Regular)
        ' Only a factor above 1 fails, so exactly 1.00 still prints PASS. A fail is shown in red
        ' and a pass in blue.
        If m_rd.PRISAVIA.ufs_ff > 1 Then
            C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_ff, "#0.00"), Font_Regular, System.Drawing.Color.Red, , 1)
            C1_FillTableCell(tbl, jj, 2, "FAIL", Font_Regular, System.Drawing.Color.Red, , 1)
        Else
            C1_FillTableCell(tbl, jj, 1, "= " & Format(m_rd.PRISAVIA.ufs_ff, "#0.00"), Font_Regular)
            C1_FillTableCell(tbl, jj, 2, "PASS", Font_Regular, System.Drawing.Color.Blue, , 1)
        End If


        Doc.RenderBlock(tbl)

    End Sub


End Class
