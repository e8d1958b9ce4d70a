' Writes the loading section of a slab design report into a C1PrintDocument as a sequence of
' captioned tables. The tables cover load notes, area loads, perpendicular line loads, parallel
' line loads, point loads, fire data and safety factors, plus footnotes. Each table is built with
' C1_FillTable and C1_FillTableCell and then passed to Doc.RenderBlock, so the order of the blocks
' below is the order they appear on the page. Values come from the report data in m_rd, mainly its
' PRISAVIA member. For the AsNz client, parallel and point load counts also come from
' ProjectManager.Project.Loading. The class field S1 is set first and appended to several captions
' and notes.
Imports C1.C1PrintDocument
Imports ComSlabController
Imports ComSlabRes
Imports PRISAVIA.modGLB

Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Builds and renders every loading table in a fixed order. Each step reuses tbl for a fresh
    ''' table, so a table must be rendered before the next C1_FillTable call replaces it. The
    ''' perpendicular and parallel arrays are shared between the two calls that fill them.
    ''' </summary>
    Private Sub PrintLoadingData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim RowIndex As Integer = 0
        Dim tbl As RenderTable = New RenderTable(Doc)
        Dim perpDirn_Value() As Single
        Dim perpDirn_loadType() As String
        Dim perpDirn_width() As Single
        Dim perpDirn_tf() As Single
        Dim perpDirn_loc() As Single
        Dim paraDirn_locS() As Single
        Dim paraDirn_locL() As Single
        Dim perpDirn_mp() As Single
        Dim perpDirn_mt() As Single
        Dim paraDirn_mp() As Single
        Dim paraDirn_mt() As Single
        Dim mystr As String

        ' S1 is " (Actions)" only under the NZS3404 design code, otherwise empty. It is reused as
        ' a suffix on later captions and on the longer-span notes, so it must be set before any
        ' table is created.
        If m_rd.curProject.icode = DESIGN_CODE.da_NZS3404 Then
            S1 = " (Actions)"
        Else
            S1 = ""
        End If

        tbl = C1_FillTable(Doc, "Loads Acting on Slab " & S1, Font_Caption2, 30, {"100%"})
        ' Row 0 holds the perpendicular note and row 1 the parallel note, so both appear when both
        ' counts are nonzero. When both are zero, the UDL-only note takes row 0 instead.
        If Not (m_rd.PRISAVIA.NUMALR = 0) Then
            C1_FillTableCell(tbl, 0, 0, "*** Note: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALR) & " ) additional line load(s) perpendicular to deck span", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        If Not (m_rd.PRISAVIA.NUMALL = 0) Then
            C1_FillTableCell(tbl, 1, 0, "*** Note: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALL) & " ) additional line load(s) parallel to deck span", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        If (m_rd.PRISAVIA.NUMALR = 0 And m_rd.PRISAVIA.NUMALL = 0) Then
            C1_FillTableCell(tbl, 0, 0, "*** Note: Slab subjected to uniformly distributed loads (UDL) ONLY", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(tbl)

        ' Area loads use a four-column label/value/label/value layout with cells placed from row 3
        ' onward. Every value is formatted with two decimals and a kN/m² suffix, e.g. 2.5 prints
        ' as "2.50 kN/m²".
        tbl = C1_FillTable(Doc, "", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})
        C1_FillTableCell(tbl, 3, 0, "Imposed (occupancy)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 3, 1, Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 3, 2, "Partitions", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 3, 3, Format(m_rd.PRISAVIA.lLoad_ilp, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tbl, 4, 0, "Ceilings and services", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' For an SD6 project on a ground floor, ceilings and services print as N/A instead of a
        ' value. The same condition later replaces the fire data with "Not required".
        If m_rd.curProject.version = curVersion_index.SD6 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            C1_FillTableCell(tbl, 4, 1, "N/A", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(tbl, 4, 1, Format(m_rd.PRISAVIA.lLoad_scs, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        C1_FillTableCell(tbl, 4, 2, "Finishes", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 4, 3, Format(m_rd.PRISAVIA.lLoad_sfi, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tbl, 5, 0, "Self weight of concrete slab (wet)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 5, 1, Format(m_rd.PRISAVIA.lLoad_dlcW, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 5, 2, "Self weight of decking", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 5, 3, Format(m_rd.PRISAVIA.deck_wt, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tbl, 6, 0, "Self weight of concrete slab (dry)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 6, 1, Format(m_rd.PRISAVIA.lLoad_dlc, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' A zero screed load prints the label "Screeds" with "None" rather than a zero value.
        If m_rd.PRISAVIA.lLoad_ssd <> 0 Then
            C1_FillTableCell(tbl, 6, 2, "Self weight of screeds", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 6, 3, Format(m_rd.PRISAVIA.lLoad_ssd, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(tbl, 6, 2, "Screeds", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 6, 3, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        C1_FillTableCell(tbl, 7, 0, "Construction load", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Both branches print twice lLoad_ilc, e.g. 0.75 becomes "1.50 kN/m²". The condition (span
        ' over 3.0 with spanType 1 and deck_Prop 0) only adds the note about the middle 3m length
        ' in column 2.
        If m_rd.PRISAVIA.span > 3.0 And m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 Then
            C1_FillTableCell(tbl, 7, 1, Format(2 * m_rd.PRISAVIA.lLoad_ilc, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 7, 2, "(applied over middle 3m length, 0.75kN/m² elsewhere)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(tbl, 7, 1, Format(2 * m_rd.PRISAVIA.lLoad_ilc, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(tbl)

        'perpendicular loading
        tbl = C1_FillTable(Doc, "Line Loads Perpendicular to Deck Span " & S1, Font_Caption2, 30, {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})
        ' The perpendicular table has a header and a row per load only when NUMALR is positive;
        ' otherwise it holds a single "None" cell.
        If m_rd.PRISAVIA.NUMALR > 0 Then

            ' getPerpendicularLoad fills the perpDirn arrays by reference. The loop below reads
            ' them from index 1 to NUMALR, so the arrays are expected to hold at least NUMALR + 1
            ' elements.
            m_rd.PRISAVIA.getPerpendicularLoad(perpDirn_Value, perpDirn_loadType, perpDirn_width, perpDirn_tf, perpDirn_loc, _
                                          perpDirn_mp, perpDirn_mt)
            ' For two-span slabs (spanType 2) whose spans differ by more than 0.01, a note
            ' spanning all 7 columns goes in row 0. For example, spans of 3.0 and 3.6 trigger it,
            ' but 3.0 and 3.005 do not.
            If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                C1_FillTableCell(tbl, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, _
                                 Font_Regular, AlignHorzEnum.Left, 7, 1)
            End If
            C1_FillTableCell(tbl, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 1, 3, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 1, 4, "Location (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 1, 5, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)

            C1_FillTableCell(tbl, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 2, 1, "Value (kN/m)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 2, 3, "(see Note 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 2, 4, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 2, 5, "Type", Font_Regular, AlignHorzEnum.Left, 1, 1)

            Dim i As Integer
            ' Rows 1 and 2 are the two-line header, so the first load lands in row 3 and load i
            ' lands in row i + 2.
            RowIndex = 2

            mystr = ""
            For i = 1 To m_rd.PRISAVIA.NUMALR
                RowIndex = RowIndex + 1
                C1_FillTableCell(tbl, RowIndex, 0, i, Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, RowIndex, 1, Format(perpDirn_Value(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, RowIndex, 2, perpDirn_width(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, RowIndex, 3, Format(perpDirn_tf(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, RowIndex, 4, perpDirn_loc(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                ' Type codes D, S and L map to Dead, Superdead and Live. Any other code leaves
                ' mystr at the previous row's text, or empty on the first row, because mystr is
                ' only reset before the loop.
                Select Case perpDirn_loadType(i)
                    Case "D"
                        mystr = "Dead"
                    Case "S"
                        mystr = "Superdead"
                    Case "L"
                        mystr = "Live"
                End Select
                C1_FillTableCell(tbl, RowIndex, 5, mystr, Font_Regular, AlignHorzEnum.Left, 1, 1)
            Next
        Else
            C1_FillTableCell(tbl, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(tbl)

        'parallel loading
        If (MelneNiaResourcesManager.Client = SciMelneNiaUIClient.AsNz) Then
            'use the project manager interface for loading
            Dim projLoading As LorvaraLoading = ProjectManager.Project.Loading
            ' Both counts are doubled: skewLoadingCnt sets how many parallel rows are printed,
            ' while pointLoadingCnt is only tested for being above zero.
            Dim skewLoadingCnt = projLoading.ParallelLoads.Count * 2
            Dim pointLoadingCnt = projLoading.PointLoads.Count * 2

            tbl = C1_FillTable(Doc, "Line Loads Parallel to Deck Span " & S1, Font_Caption2, 30, {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})
            If m_rd.PRISAVIA.NUMALL > 0 Then

                ' getParallelLoad reuses the perpDirn value, type, width and tf arrays and fills
                ' the paraDirn start and end locations. Nothing is passed for one argument. This
                ' call runs only when NUMALL is positive.
                m_rd.PRISAVIA.getParallelLoad(perpDirn_Value, perpDirn_loadType, perpDirn_width, perpDirn_tf, paraDirn_locS, _
                                         paraDirn_locL, Nothing, paraDirn_mp, paraDirn_mt)
            End If
            ' Rows are printed only when PRISAVIA reports parallel loads and the project also has
            ' some; if either count is zero the table shows "None".
            If m_rd.PRISAVIA.NUMALL > 0 AndAlso skewLoadingCnt > 0 Then
                If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                    C1_FillTableCell(tbl, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, _
                                     Font_Regular, AlignHorzEnum.Left, 7, 1)
                End If

                C1_FillTableCell(tbl, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 3, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 4, "Load Start (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 5, "Load End (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 6, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)

                C1_FillTableCell(tbl, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 1, "Value (kN/m)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 3, "(see Note 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 4, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 5, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 6, "Type", Font_Regular, AlignHorzEnum.Left, 1, 1)

                Dim i As Integer
                RowIndex = 2
                mystr = ""
                ' The loop runs to skewLoadingCnt, twice the project's parallel load count, and
                ' reads the arrays filled above. For example, 3 parallel loads give rows 3 to 8
                ' numbered 1 to 6, so the arrays must hold at least 7 elements.
                For i = 1 To skewLoadingCnt
                    RowIndex = RowIndex + 1
                    C1_FillTableCell(tbl, RowIndex, 0, i, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 1, Format(perpDirn_Value(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 2, perpDirn_width(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 3, Format(perpDirn_tf(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 4, paraDirn_locS(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 5, paraDirn_locL(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    Select Case perpDirn_loadType(i)
                        Case "D"
                            mystr = "Dead"
                        Case "S"
                            mystr = "Superdead"
                        Case "L"
                            mystr = "Live"
                    End Select
                    C1_FillTableCell(tbl, RowIndex, 6, mystr, Font_Regular, AlignHorzEnum.Left, 1, 1)
                Next ' i
            Else
                C1_FillTableCell(tbl, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
            End If
            Doc.RenderBlock(tbl)

            'now the point loading
            tbl = C1_FillTable(Doc, "Point Loading " & S1, Font_Caption2, 30, {"10%", "16%", "16%", "16%", "20%", "18%"})
            ' The point load table is gated on NUMALL as well as on the project having point
            ' loads, so point loads are not listed when NUMALL is zero.
            If m_rd.PRISAVIA.NUMALL > 0 AndAlso pointLoadingCnt > 0 Then
                If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                    C1_FillTableCell(tbl, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, _
                                     Font_Regular, AlignHorzEnum.Left, 6, 1)
                End If

                C1_FillTableCell(tbl, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 3, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 4, "Location (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 5, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)

                C1_FillTableCell(tbl, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 1, "Value (kN)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 3, "length (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 4, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 5, "(see Note 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)

                Dim i As Int16
                RowIndex = 2
                mystr = ""
                i = 1
                ' Each PointLoading yields two consecutive rows sharing width, length, location
                ' and tf: first its dead value, then its live value. The counter i numbers them
                ' continuously, so 2 point loads fill rows 3 to 6 numbered 1 to 4.
                For Each ptLoading As PointLoading In projLoading.PointLoads
                    RowIndex = RowIndex + 1
                    C1_FillTableCell(tbl, RowIndex, 0, i, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 1, Format(ptLoading.Point_dead, "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 2, ptLoading.Point_b0, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 3, ptLoading.Point_length, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 4, ptLoading.Point_location, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 5, ptLoading.Point_tf, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    RowIndex = RowIndex + 1
                    i = i + 1
                    C1_FillTableCell(tbl, RowIndex, 0, i, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 1, Format(ptLoading.Point_live, "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 2, ptLoading.Point_b0, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 3, ptLoading.Point_length, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 4, ptLoading.Point_location, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 5, ptLoading.Point_tf, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    i = i + 1
                Next
            Else
                C1_FillTableCell(tbl, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
            End If
            Doc.RenderBlock(tbl)
        Else
            'use the PRISAVIA.DLL interface for loading
            tbl = C1_FillTable(Doc, "Line Loads Parallel to Deck Span " & S1, Font_Caption2, 30, {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})
            If m_rd.PRISAVIA.NUMALL > 0 Then

                m_rd.PRISAVIA.getParallelLoad(perpDirn_Value, perpDirn_loadType, perpDirn_width, perpDirn_tf, paraDirn_locS, _
                                         paraDirn_locL, Nothing, paraDirn_mp, paraDirn_mt)
                If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                    C1_FillTableCell(tbl, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, _
                                     Font_Regular, AlignHorzEnum.Left, 7, 1)
                End If

                C1_FillTableCell(tbl, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 3, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 4, "Load Start (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 5, "Load End (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 1, 6, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)

                C1_FillTableCell(tbl, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 1, "Value (kN/m)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 3, "(see Note 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 4, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 5, "(see Note 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(tbl, 2, 6, "Type", Font_Regular, AlignHorzEnum.Left, 1, 1)

                Dim i As Integer
                RowIndex = 2

                mystr = ""
                ' Load i goes in row i + 2. Columns 4 and 5 show the start and end locations from
                ' paraDirn_locS and paraDirn_locL.
                For i = 1 To m_rd.PRISAVIA.NUMALL
                    RowIndex = RowIndex + 1
                    C1_FillTableCell(tbl, RowIndex, 0, i, Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 1, Format(perpDirn_Value(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 2, perpDirn_width(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 3, Format(perpDirn_tf(i), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 4, paraDirn_locS(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    C1_FillTableCell(tbl, RowIndex, 5, paraDirn_locL(i), Font_Regular, AlignHorzEnum.Left, 1, 1)
                    ' The same D/S/L mapping as for perpendicular loads applies, and an unmatched
                    ' code keeps the previous row's type text.
                    Select Case perpDirn_loadType(i)
                        Case "D"
                            mystr = "Dead"
                        Case "S"
                            mystr = "Superdead"
                        Case "L"
                            mystr = "Live"
                    End Select
                    C1_FillTableCell(tbl, RowIndex, 6, mystr, Font_Regular, AlignHorzEnum.Left, 1, 1)
                Next
            Else
                C1_FillTableCell(tbl, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
            End If
            Doc.RenderBlock(tbl)
        End If

        ' The footnotes explain the "(see Note 1)" and "(see Note 2)" headers, so they are written
        ' only when at least one line load count is nonzero.
        If m_rd.PRISAVIA.NUMALL <> 0 Or m_rd.PRISAVIA.NUMALR <> 0 Then
            C1_Regular(Doc, " *** Note 1: tf, thickness of joint-free durable finishes at location of loading (see BS 5950 : Part 4 : cl. 6.7)", False, False)
            C1_Regular(Doc, " *** Note 2: All distance measurements from Left Hand Support ", False, False)
        End If

        ' Fire Data
        tbl = C1_FillTable(Doc, "Fire Data", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})
        ' fire_EuroMeth values 0, 1 and 2 select the method title. Any other value leaves the
        ' title empty.
        Dim fire_title As String = ""

        If m_rd.PRISAVIA.fire_EuroMeth = 0 Then
            fire_title = "Mesh + Deck Method"
        ElseIf m_rd.PRISAVIA.fire_EuroMeth = 1 Then
            fire_title = "Bar Method"
        ElseIf m_rd.PRISAVIA.fire_EuroMeth = 2 Then
            fire_title = "Fibre + Deck (+Bar)"
        End If
        ' For an SD6 ground floor only "Not required" is written, in cell (1,1), and neither the
        ' method nor the fire period is shown.
        If m_rd.curProject.version = curVersion_index.SD6 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            C1_FillTableCell(tbl, 1, 1, "Not required", Font_Caption2, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(tbl, 0, 0, "Design method", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 0, 1, fire_title, Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, 0, 2, "Fire resistance period", Font_Regular, AlignHorzEnum.Left, 1, 1)
            ' The "# mins" format prints a whole number of minutes, e.g. 60 gives "60 mins".
            C1_FillTableCell(tbl, 0, 3, Format(m_rd.PRISAVIA.fire_prd, "# mins"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(tbl)

        ' partial factors of actions and materials
        tbl = C1_FillTable(Doc, "Capacity and Loading Safety Factors", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})
        ' The left two columns list action factors and the right two list material entries. Each
        ' header spans two columns in row 0.
        C1_FillTableCell(tbl, 0, 0, "Actions", Font_Bold, AlignHorzEnum.Left, 2, 1)
        C1_FillTableCell(tbl, 0, 2, "Materials", Font_Bold, AlignHorzEnum.Left, 2, 1)

        C1_FillTableCell(tbl, 1, 0, "Permanent", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.Europsf_gamma_G, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' cntr tracks the next free row in the left column. The accidental row is inserted only
        ' for non-AsNz clients, which shifts the rows below it down by one. For example, Variable
        ' lands in row 2 for AsNz and row 3 otherwise, and psi s in row 4 or 5.
        Dim cntr As Int16 = 2
        If MelneNiaResourcesManager.Client <> SciMelneNiaUIClient.AsNz Then
            C1_FillTableCell(tbl, cntr, 0, "Permanent - accidental", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(tbl, cntr, 1, "N/A", Font_Regular, AlignHorzEnum.Left, 1, 1)
            cntr = cntr + 1
        End If

        C1_FillTableCell(tbl, cntr, 0, "Variable", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, cntr, 1, Format(m_rd.PRISAVIA.Europsf_gamma_Q, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        cntr = cntr + 1
        C1_FillTableCell(tbl, cntr, 0, "Combination factor - Fire, psi l", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, cntr, 1, Format(m_rd.PRISAVIA.Europsf_psi1, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        cntr = cntr + 1
        C1_FillTableCell(tbl, cntr, 0, "Combination factor, psi s", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, cntr, 1, Format(m_rd.PRISAVIA.Europsf_psi0, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The right column is placed at fixed rows, independent of cntr: psi c goes in row 1, and
        ' the capacity factor reference goes in row 2 spanning two columns.
        C1_FillTableCell(tbl, 1, 2, "Combination factor, psi c", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(tbl, 1, 3, Format(m_rd.PRISAVIA.Europsf_psi2, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(tbl, 2, 2, "Capacity factors as per AS/NZS 2327, Table 1.4.3", Font_Regular, AlignHorzEnum.Left, 2, 1)
        Doc.RenderBlock(tbl)

    End Sub

End Class
