' Writes the loading-input section of a BS 5950 slab report into a C1PrintDocument, using values
' read from m_rd (its PRISAVIA data and curProject settings). PrintLoadingData builds a sequence
' of tables: a note on the kinds of load, a grid of area loads, two tables of additional line
' loads (perpendicular and parallel to the deck span), fire data, and partial safety factors. Each
' table is filled with C1_FillTable and C1_FillTableCell and then emitted with Doc.RenderBlock
' before RT is reused for the next one, so the tables print in call order.
' BS5950_ConStage_melneNia starts a new page and prints the construction-stage sections in a fixed
' sequence.
Option Strict Off
Option Explicit On

Imports C1.C1PrintDocument

Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Builds every table on the single RT variable. Each table must be passed to Doc.RenderBlock
    ''' before RT is reassigned, or that table never reaches the document. Cell positions are given
    ''' as explicit row and column indices, so rows a table does not fill are left unused.
    ''' </summary>
    Private Sub PrintLoadingData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim RT As New C1.C1PrintDocument.RenderTable(Doc)

        Dim i As Integer = 0

        ' These arrays start as Nothing and are filled by getPerpendicularLoad or getParallelLoad.
        ' The loops below read them at indices 1 up to the load count, so each getter must supply
        ' elements at those indices. The parallel call refills the same arrays after the
        ' perpendicular table has been rendered.
        Dim fLoad() As Single = Nothing
        Dim sLoad() As String = Nothing
        Dim fWidth() As Single = Nothing
        Dim fTf() As Single = Nothing
        Dim fDist() As Single = Nothing

        Dim fStartDist() As Single = Nothing
        Dim fEndDist() As Single = Nothing


        ' S1 becomes " (ACTIONS)" only for the code_actions design code and is empty otherwise. It
        ' is appended to the first caption, to both line-load captions and to the longer-span
        ' notes.
        If (m_rd.curProject.icode = modGLB.design_code.code_actions) Then
            S1 = " (ACTIONS)"
        Else
            S1 = ""
        End If

        RT = C1_FillTable(Doc, "LOADS ACTING ON SLAB :" & S1, Font_Caption2, 30, {"100%"})

        ' The perpendicular-load note goes in row 0 and the parallel-load note in row 1. When both
        ' counts are zero, the UDL-only note takes row 0 instead. For example, NUMALR = 0 and
        ' NUMALL = 2 leaves row 0 empty and prints only the parallel note in row 1.
        If Not m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(RT, 0, 0, "*** NOTE: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALR) & " ) additional line load(s) perpendicular to deck span", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        If Not m_rd.PRISAVIA.NUMALL = 0 Then
            C1_FillTableCell(RT, 1, 0, "*** NOTE: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALL) & " ) additional line load(s) parallel to deck span", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        If m_rd.PRISAVIA.NUMALR = 0 And m_rd.PRISAVIA.NUMALL = 0 Then
            C1_FillTableCell(RT, 0, 0, "*** NOTE: Slab subjected to uniformly distributed loads (UDL) ONLY", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        Doc.RenderBlock(RT)

        ' Four-column grid of label and value pairs starting at row 3. Values use "#0.00 kN/m²",
        ' so 2.5 prints as "2.50 kN/m²".
        RT = C1_FillTable(Doc, "", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})

        C1_FillTableCell(RT, 3, 0, "Imposed (occupancy)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 1, Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 2, "Partitions", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 3, Format(m_rd.PRISAVIA.lLoad_ilp, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 4, 0, "Ceilings and services", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' On Ver2000 ground floors, ceilings and services show "N/A". The same condition later
        ' replaces the fire data with "Not required" and drops the fire safety factor.
        If m_rd.curProject.version = modGLB.curVersion_index.Ver2000 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            C1_FillTableCell(RT, 4, 1, "N/A", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(RT, 4, 1, Format(m_rd.PRISAVIA.lLoad_scs, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        C1_FillTableCell(RT, 4, 2, "Finishes", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 4, 3, Format(m_rd.PRISAVIA.lLoad_sfi, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 5, 0, "Self weight of concrete slab (wet)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 5, 1, Format(m_rd.PRISAVIA.lLoad_dlcW, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 5, 2, "Self weight of decking", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 5, 3, Format(m_rd.PRISAVIA.deck_wt, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 6, 0, "Self weight of concrete slab (dry)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 6, 1, Format(m_rd.PRISAVIA.lLoad_dlc, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' A zero screed weight prints as "Screeds / NONE" instead of a 0.00 value.
        If Not m_rd.PRISAVIA.lLoad_ssd = 0 Then
            C1_FillTableCell(RT, 6, 2, "Self weight of screeds", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 6, 3, Format(m_rd.PRISAVIA.lLoad_ssd, "#0.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(RT, 6, 2, "Screeds", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 6, 3, "NONE", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        C1_FillTableCell(RT, 7, 0, "Construction load", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' A single-span (spanType 1) slab longer than 3 with deck_Prop 0 gets the "#.00" format
        ' plus the middle-3m note in column 2. Every other case uses "#.0" with no note, so 1.5
        ' prints as "1.50 kN/m²" in the first branch and "1.5 kN/m²" in the second.
        If m_rd.PRISAVIA.span > 3 And m_rd.PRISAVIA.spanType = 1 And m_rd.PRISAVIA.deck_Prop = 0 Then
            C1_FillTableCell(RT, 7, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#.00 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 7, 2, "(applied over middle 3m length, 0.75kN/m² elsewhere)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Else
            C1_FillTableCell(RT, 7, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#.0 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        Doc.RenderBlock(RT)

        ' Seven equal columns. The perpendicular table fills columns 0 to 5, and the parallel
        ' table, which uses the same layout, fills 0 to 6.
        RT = C1_FillTable(Doc, "LINE LOADS PERPENDICULAR TO DECK SPAN :" & S1, Font_Caption2, 30, {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})

        If m_rd.PRISAVIA.NUMALR > 0 Then
            m_rd.PRISAVIA.getPerpendicularLoad(fLoad, sLoad, fWidth, fTf, fDist)

            ' The note is added only for spanType 2 when the two spans differ by more than 0.01.
            ' For example, span1 3.0 and span2 3.5 differ by 0.5 and get the note, while equal
            ' spans do not. The note spans all seven columns of row 0.
            If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                C1_FillTableCell(RT, 0, 0, "NOTE: Additional loads assumed on longer span ONLY." & S1, Font_Regular, AlignHorzEnum.Left, 7, 1)
            End If

            ' Column headers occupy rows 1 and 2. Data starts at row 3 because i begins at 2 and
            ' is incremented before each row, so load j lands in row j + 2.
            C1_FillTableCell(RT, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 3, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 4, "Location (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 5, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)

            C1_FillTableCell(RT, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 1, "Value (kN/m)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 3, "(see NOTE 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 4, "(see NOTE 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 5, "Type", Font_Regular, AlignHorzEnum.Left, 1, 1)

            Dim fType As String = ""
            i = 2
            For j As Integer = 1 To m_rd.PRISAVIA.NUMALR
                i = i + 1
                ' Load values and tf use "0.0", so 12.34 prints as "12.3". Width and location are
                ' passed unformatted.
                C1_FillTableCell(RT, i, 0, j, Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 1, Format(fLoad(j), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 2, fWidth(j), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 3, Format(fTf(j), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 4, fDist(j), Font_Regular, AlignHorzEnum.Left, 1, 1)

                ' fType is declared outside the loop and never reset inside it. A code other than
                ' D, S or L therefore shows the previous row's type, or an empty string on the
                ' first row.
                Select Case sLoad(j)
                    Case "D"
                        fType = "Dead"
                    Case "S"
                        fType = "Superdead"
                    Case "L"
                        fType = "Live"
                End Select

                C1_FillTableCell(RT, i, 5, fType, Font_Regular, AlignHorzEnum.Left, 1, 1)
            Next
        Else
            C1_FillTableCell(RT, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        Doc.RenderBlock(RT)


        RT = C1_FillTable(Doc, "LINE LOADS PARALLEL TO DECK SPAN :" & S1, Font_Caption2, 30, {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})

        If m_rd.PRISAVIA.NUMALL > 0 Then
            ' Start and end distances come from separate arrays, and the last argument is passed
            ' as Nothing. The rows that follow mirror the perpendicular table with one extra
            ' column.
            m_rd.PRISAVIA.getParallelLoad(fLoad, sLoad, fWidth, fTf, fStartDist, fEndDist, Nothing)

            If m_rd.PRISAVIA.spanType = 2 And Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01 Then
                ' Same longer-span condition as the perpendicular table, but this note is
                ' justified rather than left-aligned.
                C1_FillTableCell(RT, 0, 0, "NOTE: Additional loads assumed on longer span ONLY." & S1, Font_Regular, AlignHorzEnum.Justify, 7, 1)
            End If

            C1_FillTableCell(RT, 1, 0, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 1, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 2, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 3, "tf (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 4, "Load Start (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 5, "Load End (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 6, "Load", Font_Regular, AlignHorzEnum.Left, 1, 1)

            C1_FillTableCell(RT, 2, 0, "No", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 1, "Value (kN/m)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 2, "width (mm)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 3, "(see NOTE 1)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 4, "(see NOTE 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 5, "(see NOTE 2)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 2, 6, "Type", Font_Regular, AlignHorzEnum.Left, 1, 1)

            Dim fType As String = ""
            i = 2
            For j As Integer = 1 To m_rd.PRISAVIA.NUMALL
                i = i + 1
                C1_FillTableCell(RT, i, 0, j, Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 1, Format(fLoad(j), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 2, fWidth(j), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 3, Format(fTf(j), "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 4, fStartDist(j), Font_Regular, AlignHorzEnum.Left, 1, 1)
                C1_FillTableCell(RT, i, 5, fEndDist(j), Font_Regular, AlignHorzEnum.Left, 1, 1)

                Select Case sLoad(j)
                    Case "D"
                        fType = "Dead"
                    Case "S"
                        fType = "Superdead"
                    Case "L"
                        fType = "Live"
                End Select

                C1_FillTableCell(RT, i, 6, fType, Font_Regular, AlignHorzEnum.Left, 1, 1)
            Next
        Else
            C1_FillTableCell(RT, 0, 0, "None", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If


        Doc.RenderBlock(RT)

        ' NOTE 1 and NOTE 2 are printed whenever either line-load table has entries, because the
        ' "(see NOTE n)" headers in those tables refer to them.
        If (Not (m_rd.PRISAVIA.NUMALL = 0) Or (Not m_rd.PRISAVIA.NUMALR = 0)) Then

            C1_Regular(Doc, " ***NOTE 1: tf, thickness of joint-free durable finishes at location of loading (see BS 5950 : Part 4 : cl. 6.7)", False, False)
            C1_Regular(Doc, " ***NOTE 2: All distance measurements from Left Hand Support ", False, False)
        End If


        Dim fireMeth As String

        RT = C1_FillTable(Doc, "FIRE DATA :", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})
        ' For Ver2000 ground floors, only "Not required" is written, in row 1, column 1, using the
        ' caption font. Otherwise, fire_Meth = 1 shows "FIRE ENGINEERING" and any other value
        ' shows "SIMPLE".
        If m_rd.curProject.version = modGLB.curVersion_index.Ver2000 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            C1_FillTableCell(RT, 1, 1, "Not required", Font_Caption2, AlignHorzEnum.Left, 1, 1)
        Else
            If m_rd.PRISAVIA.fire_Meth = 1 Then
                fireMeth = "FIRE ENGINEERING"
            Else
                fireMeth = "SIMPLE"
            End If


            C1_FillTableCell(RT, 0, 0, "Design method", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 0, 1, fireMeth, Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 0, 2, "Fire resistance period", Font_Regular, AlignHorzEnum.Left, 1, 1)
            ' The "# mins" format prints a period of 60 as "60 mins".
            C1_FillTableCell(RT, 0, 3, Format(m_rd.PRISAVIA.fire_prd, "# mins"), Font_Regular, AlignHorzEnum.Left, 1, 1)

            C1_FillTableCell(RT, 1, 0, "Non-permanent imposed loads", Font_Regular, AlignHorzEnum.Left, 1, 1)
            ' The non-permanent imposed load is fire_Pro times the occupancy load lLoad_ilo. For
            ' example, 0.8 × 5.0 = 4.0 prints as "4.0 kN/m²".
            C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.fire_Pro * m_rd.PRISAVIA.lLoad_ilo, "0.0 kN/m²"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(RT)

        ' All factors print with two decimals. The fire factor is left out under the same Ver2000
        ' ground-floor condition that suppresses the fire data.
        RT = C1_FillTable(Doc, "PARTIAL SAFETY FACTORS :", Font_Caption2, 30, {"30%", "20%", "30%", "20%"})
        C1_FillTableCell(RT, 0, 0, "Dead (self weight)", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 1, Format(m_rd.PRISAVIA.psf_dead, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 2, "Imposed", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 3, Format(m_rd.PRISAVIA.psf_live, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 1, 0, "Super imposed dead", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.psf_sdead, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        If Not (m_rd.curProject.version = modGLB.curVersion_index.Ver2000 And m_rd.floorType = ReportCommonData.floor_type.ftGround) Then
            C1_FillTableCell(RT, 1, 2, "Fire (occupancy loads)", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(RT, 1, 3, Format(m_rd.PRISAVIA.psf_FIRE, "0.00"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(RT)

    End Sub

    ''' <summary>
    ''' Starts the construction stage on a new page under its own caption, then prints loadings,
    ''' effective span, shear, web crushing, bending, deflection and serviceability stress checks in
    ''' that order.
    ''' </summary>
    Private Sub BS5950_ConStage_melneNia(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Doc.NewPage()
        C1_Caption1(Doc, "CONSTRUCTION STAGE")
        csPrntLoadingsData(Doc)
        csPrntEffectiveSpanData(Doc)
        csPrntShearResistanceCheck(Doc)
        csPrntWebCrushingResistanceCheck(Doc)
        csPrntBendingCheck(Doc)
        csPrntDeflectionCheck(Doc)
        csPrintServiceabilityStressCheck(Doc)
    End Sub
End Class
