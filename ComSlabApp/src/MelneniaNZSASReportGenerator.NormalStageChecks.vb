' Writes the normal-stage checks of a slab report into a C1PrintDocument: bending resistance, fire
' resistance, deflection and dynamic sensitivity. Each method reads values from m_rd.PRISAVIA and
' writes a caption. It then builds a table with the OutputBase helpers, fills label and value
' cells, and adds a verdict cell in blue for a pass or red for a fail. Doc.RenderBlock renders the
' table last. The only values worked out here are the fire effective span, the fire unity factor,
' the deflection limits and the frequency; everything else is printed as read. The methods share
' only Doc and m_rd and change neither, so each appends its section wherever the document
' currently ends.
Imports System
Imports C1.C1PrintDocument
Imports PRISAVIA.SlabDesign
Imports PRISAVIA.Math
Imports System.Math
Imports System.Drawing
Imports Infragistics.Win.UltraWinGrid
Imports ComSlabApp.OutputBase

Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

#Region "Private Methods - NZ"

    ''' <summary>
    ''' The caption's reference depends on deck_LongShearMeth: 2 gives Clause 2.7.2 and 1 gives
    ''' Appendix D. Any other value leaves ReportString empty, so the caption ends in "()".
    ''' </summary>
    Private Sub nsPrntBendingResistanceCheck(ByVal Doc As C1PrintDocument)

        Dim Tbl As New RenderTable(Doc)

        Dim ReportString As String = ""
        If (m_rd.PRISAVIA.deck_LongShearMeth = 2) Then
            ReportString = "AS/NZS 2327 Clause 2.7.2"
        ElseIf (m_rd.PRISAVIA.deck_LongShearMeth = 1) Then
            ReportString = "AS/NZS 2327 Appendix D"
        End If
        OutputBase.C1_Caption2(Doc, String.Format("Bending Resistance Check ({0})", ReportString), False)

        ' Six rows in three columns: rows 0 to 4 hold label and value, and row 5 holds the unity
        ' factor text and the verdict.
        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 6, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(Tbl, 0, 0, "Applied bending moment ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 0, 1, Format(m_rd.PRISAVIA.ns_Map, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 1, 0, "Depth of concrete stress block ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 1, 1, Format(m_rd.PRISAVIA.deck_dc, "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 2, 0, "Lever arm ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 2, 1, Format(m_rd.PRISAVIA.deck_z, "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 3, 0, "Compression in concrete ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 3, 1, Format(m_rd.PRISAVIA.deck_Fcon, "#0.00 kN/m"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 4, 0, "Moment Resistance ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 4, 1, Format(m_rd.PRISAVIA.ns_MrP, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)

        Dim LessThanStr As String

        ' Both the "< 1"/"> 1" text and the verdict test ufs_ff with <=, so a factor of exactly
        ' 1.00 prints " < 1" and PASS.
        If (m_rd.PRISAVIA.ufs_ff <= 1.0!) Then
            LessThanStr = " < 1"
        Else
            LessThanStr = " > 1"
        End If

        ' The ratio shown is ns_Map/ns_MrP, but the printed result is ufs_ff as stored, not a
        ' division done here. For example, with Map 12.5, MrP 25 and ufs_ff 0.5 the cell reads
        ' "Unity Factor = 12.50/25.00 = 0.50 < 1".
        OutputBase.C1_FillTableCell(Tbl, 5, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & LessThanStr, m_rd.PRISAVIA.ns_Map, m_rd.PRISAVIA.ns_MrP, m_rd.PRISAVIA.ufs_ff), OutputBase.Font_Regular, , 2, 1)

        If (m_rd.PRISAVIA.ufs_ff <= 1.0!) Then
            OutputBase.C1_FillTableCell(Tbl, 5, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 2, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 5, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 2, 1)
        End If


        Doc.RenderBlock(Tbl)

    End Sub


    Private Sub nsPrntFireResistanceCheck(ByVal Doc As C1PrintDocument)

        Dim Tbl As New RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Fire Resistance", False)

        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 3, New String() {"30%", "70%"})

        Doc.RenderBlock(Tbl)

        Dim nsSpanEffective As Single
        ' A deck depth of exactly 225 uses clear span plus bearing, capped by span. For continuity
        ' 2 it adds half of supwidth + bearingW converted from mm: clearSpan 4.0, supwidth 200 and
        ' bearingW 100 give 4.0 + 300/2000 = 4.15 m.
        If m_rd.PRISAVIA.deck_h = 225 Then
            If m_rd.PRISAVIA.slab_continuity = 2 Then
                nsSpanEffective = m_rd.PRISAVIA.deck_clearSpan + (m_rd.PRISAVIA.supwidth + m_rd.PRISAVIA.deck_bearingW) / 2000
            Else
                nsSpanEffective = (m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_bearingW / 1000)
            End If
            nsSpanEffective = Min(m_rd.PRISAVIA.span, nsSpanEffective)
        Else
            ' Other depths take the span less the support width, with the width capped at 150 mm.
            ' A 200 mm support on a 5 m span gives 5 - 0.15 = 4.85 m.
            nsSpanEffective = m_rd.PRISAVIA.span - (Min(m_rd.PRISAVIA.supwidth, 150) / 1000)

        End If

        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 6, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(Tbl, 0, 0, "Effective span in fire ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 0, 1, Format(nsSpanEffective, "#0.00 m"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 1, 0, "Fire total UDL ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 1, 1, Format(m_rd.PRISAVIA.out_Fire_total_UDL, "#0.00 kN/m²"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 2, 0, "Fire free moment ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 2, 1, Format(m_rd.PRISAVIA.fire_Ma, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)

        ' When fire_Mr differs from fire_Msag, both the sagging and the total resistance are
        ' listed. Otherwise only the total goes in row 4 and row 3 stays blank.
        If m_rd.PRISAVIA.fire_Mr <> m_rd.PRISAVIA.fire_Msag Then
            OutputBase.C1_FillTableCell(Tbl, 3, 0, "Moment resistance ", OutputBase.Font_Regular, , 1, 1)
            OutputBase.C1_FillTableCell(Tbl, 3, 1, Format(m_rd.PRISAVIA.fire_Msag, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)

            OutputBase.C1_FillTableCell(Tbl, 4, 0, "Total moment resistance ", OutputBase.Font_Regular, , 1, 1)
            OutputBase.C1_FillTableCell(Tbl, 4, 1, Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 4, 0, "Total moment resistance ", OutputBase.Font_Regular, , 1, 1)
            OutputBase.C1_FillTableCell(Tbl, 4, 1, Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), OutputBase.Font_Regular, , 1, 1)

        End If


        OutputBase.C1_FillTableCell(Tbl, 5, 0, "Unity Factor ", OutputBase.Font_Regular, , 1, 1)
        ' The fire unity factor is computed here as fire_Ma / fire_Mr in Single arithmetic. A zero
        ' fire_Mr yields Infinity or NaN, and both fail the <= 1 test below, so the verdict is
        ' FAIL.
        OutputBase.C1_FillTableCell(Tbl, 5, 1, Format(m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr, "#0.00"), OutputBase.Font_Regular, , 1, 1)

        If (m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr <= 1.0!) Then
            OutputBase.C1_FillTableCell(Tbl, 5, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 2, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 5, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 2, 1)
        End If

        Doc.RenderBlock(Tbl)

    End Sub


    Private Sub nsPrntDeflectionCheck(ByVal Doc As C1PrintDocument)

        Dim Tbl As New RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Deflection", False)
        OutputBase.C1_Caption3Left(Doc, "Properties")

        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 3, New String() {"30%", "70%"})

        OutputBase.C1_FillTableCell(Tbl, 0, 0, "Modular ratio ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 0, 1, Format(m_rd.PRISAVIA.slab_alpha, "#0.00"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 1, 0, "Uncracked section inertia ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 1, 1, Format(m_rd.PRISAVIA.slab_Ixu, "#0.00 mm⁴"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 2, 0, "Cracked section inertia ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 2, 1, Format(m_rd.PRISAVIA.slab_Ixc, "#0.00 mm⁴"), OutputBase.Font_Regular, , 1, 1)

        Doc.RenderBlock(Tbl)
        OutputBase.C1_Caption3Left(Doc, "Deflection Checks")

        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(Tbl, 0, 0, "Imposed load deflection ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 0, 1, Format(m_rd.PRISAVIA.ns_def, "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 1, 0, "Allowable deflection (20 mm max) ", OutputBase.Font_Regular, , 1, 1)
        ' Allowable imposed-load deflection is span over lLoad_idL in mm, capped at 20 mm. For
        ' example, Leff 5 m and idL 350 give 5000/350 = 14.29 mm.
        OutputBase.C1_FillTableCell(Tbl, 1, 1, Format(Min(20, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_idL), "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        ' The comparison is strict, so a deflection equal to the limit is UNSATISFACTORY. The
        ' verdict sits in column 2 of the limit row, and the same expression is evaluated again
        ' rather than reused.
        If (m_rd.PRISAVIA.ns_def < Min(20, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_idL)) Then
            OutputBase.C1_FillTableCell(Tbl, 1, 2, "SATISFACTORY", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 2, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 1, 2, "UNSATISFACTORY", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 2, 1)
        End If

        OutputBase.C1_FillTableCell(Tbl, 2, 0, "Total deflection ", OutputBase.Font_Regular, , 1, 1)
        ' Total deflection is the sum of ns_def, ns_defA and ns_defpr; the same sum is recomputed
        ' for the test below.
        OutputBase.C1_FillTableCell(Tbl, 2, 1, Format(m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA + m_rd.PRISAVIA.ns_defpr, "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 3, 0, "Allowable deflection ", OutputBase.Font_Regular, , 1, 1)
        ' The total limit is the smaller of lLoad_tdLA and span over lLoad_tdL in mm. For example,
        ' Leff 5 m and tdL 250 give 20 mm, unless lLoad_tdLA is smaller.
        OutputBase.C1_FillTableCell(Tbl, 3, 1, Format(Min(m_rd.PRISAVIA.lLoad_tdLA, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_tdL), "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        ' The comparison is strict here as well, so reaching the limit exactly prints FAIL.
        If (m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA + m_rd.PRISAVIA.ns_defpr < Min(m_rd.PRISAVIA.lLoad_tdLA, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_tdL)) Then
            OutputBase.C1_FillTableCell(Tbl, 3, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 2, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 3, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 2, 1)
        End If


        Doc.RenderBlock(Tbl)


    End Sub

    Private Sub nsDynamicSensitivityCheck(ByVal Doc As C1PrintDocument)

        Dim Tbl As New RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Dynamic Sensitivity", False)
        Tbl = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(Tbl, 0, 0, "Dynamic inertia (cracked section) ", OutputBase.Font_Regular, , 1, 1)
        ' Dividing by 10000 turns mm⁴ into the cm⁴ shown, since 1 cm⁴ = 10⁴ mm⁴.
        OutputBase.C1_FillTableCell(Tbl, 0, 1, Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000!, "#0.00 cm⁴"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 1, 0, "Maximum deflection ", OutputBase.Font_Regular, , 1, 1)
        OutputBase.C1_FillTableCell(Tbl, 1, 1, Format(m_rd.PRISAVIA.ns_defD, "#0.00 mm"), OutputBase.Font_Regular, , 1, 1)

        OutputBase.C1_FillTableCell(Tbl, 2, 0, "Frequency ", OutputBase.Font_Regular, , 1, 1)
        ' Frequency is 18 / √deflection in mm; ns_defD of 4 mm gives 18/2 = 9.00 Hz. Zero gives
        ' Infinity and a negative value gives NaN in the printed text.
        OutputBase.C1_FillTableCell(Tbl, 2, 1, Format(18.0! / Sqrt(m_rd.PRISAVIA.ns_defD), "#0.00 Hz"), OutputBase.Font_Regular, , 1, 1)

        Dim LessThanStr As String
        If m_rd.PRISAVIA.ufs_ll <= 1.0! Then
            LessThanStr = " < 1"
        Else
            LessThanStr = " > 1"
        End If
        ' The ratio shown is lLoad_NFL over the frequency just computed, but the printed result is
        ' ufs_ll as stored. For example, NFL 5 against 9 Hz reads 5.00/9.00 followed by ufs_ll.
        OutputBase.C1_FillTableCell(Tbl, 3, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & LessThanStr, m_rd.PRISAVIA.lLoad_NFL, 18.0! / Sqrt(m_rd.PRISAVIA.ns_defD), m_rd.PRISAVIA.ufs_ll), OutputBase.Font_Regular, , 2, 1)
        ' The verdict tests > 1, so a factor of exactly 1.00 passes, matching the "< 1" text
        ' above.
        If m_rd.PRISAVIA.ufs_ll > 1.0! Then
            OutputBase.C1_FillTableCell(Tbl, 3, 2, "FAIL ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Center, 2, 1)
        Else
            OutputBase.C1_FillTableCell(Tbl, 3, 2, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Center, 2, 1)
        End If

        Doc.RenderBlock(Tbl)

    End Sub

#End Region

End Class
