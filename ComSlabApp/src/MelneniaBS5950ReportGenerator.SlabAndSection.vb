' Builds two report sections for a composite slab design: a concrete slab data table, and a block
' of section properties. All values come from m_rd (PRISAVIA, fibre_details, deckDetails,
' curProject) and are laid out as C1PrintDocument RenderTables through the C1_FillTable and
' C1_FillTableCell helpers. PrintConcreteSlabData first calls chkCover to get any cover error or
' note text, which takes row 0 of its table above the data rows. Optional row groups are placed
' with a running row counter, so each group that is present pushes later rows down. Each table is
' filled completely before Doc.RenderBlock adds it, so the order of RenderBlock calls is the order
' on the page.
Option Strict Off
Option Explicit On

Imports C1.C1PrintDocument
Imports ComSlabController.ProjectManager

Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator
    ''' <summary>
    ''' Writes the concrete slab table. Rows 0 to 3 have fixed positions, and everything after them
    ''' is appended through curr_row according to the reinforcement type, version and screed
    ''' settings.
    ''' </summary>
    Private Sub PrintConcreteSlabData(ByVal Doc As C1PrintDocument)
        Dim tbl As RenderTable = New RenderTable(Doc)
        Dim state, slab_type, cover_type As String
        Dim curr_row As Integer
        ' strMesh is a local copy of the mesh code, so the displayed mesh text can differ from the
        ' stored mesh_type that chkCover later measures with Len.
        Dim strMesh As String = m_rd.PRISAVIA.mesh_type
        ' Only New Zealand BS5950 projects get a suffix appended to the listed mesh codes, e.g.
        ' "664" becomes "664/188". Any other code, or any other project or locale, is shown
        ' unchanged. Both conditions are evaluated because And does not short-circuit.
        If Project.Job_Props.curProject_iCode = "BS5950" And Project.Job_Props.iLocale = "New Zealand" Then
            If strMesh = "668" Then
                strMesh = "668/84"
            ElseIf strMesh = "666" Then
                strMesh = "666/132"
            ElseIf strMesh = "665" Then
                strMesh = "665/147"
            ElseIf strMesh = "664" Then
                strMesh = "664/188"
            ElseIf strMesh = "663" Then
                strMesh = "663/208"
            ElseIf strMesh = "662" Then
                strMesh = "662/265"
            ElseIf strMesh = "661" Then
                strMesh = "661/295"
            End If
        End If

        ' A slab_type of 1 selects lightweight concrete. Every other value is reported as normal
        ' weight.
        If m_rd.PRISAVIA.slab_type = 1 Then
            slab_type = "[Light Weight Concrete ;"
        Else
            slab_type = "[Normal Weight Concrete ;"
        End If
        cover_type = " Grade " & m_rd.PRISAVIA.slab_class & ";"
        ' The bracketed title suffix names the mesh for mesh slabs and gives both fibre quantities
        ' otherwise. Str puts a leading space before a non-negative novoMesh value, while
        ' fibreMesh is fixed to one decimal.
        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH Then
            state = " Mesh : " & strMesh & "]"
        Else
            state = " Fibre Reinforced : FibreMesh " & Format(m_rd.fibre_details.fibreMesh, "0.0") & " NovoMesh " & Str(m_rd.fibre_details.novoMesh) & "]"
        End If
        ' The title joins the three parts built above into one caption. The four column widths
        ' (30/20/30/20) pair each label column with a value column for every row below.
        tbl = C1_FillTable(Doc, "CONCRETE SLAB : " & slab_type + cover_type + state, Font_Caption2, 20, New String() {"30%", "20%", "30%", "20%"})
        Dim failcover As Boolean
        Dim failcvrtxt As String = ""
        Dim mesh_topping_thk As Single
        Dim mesh_cvr_lmt1, mesh_cvr_lmt2, mesh_cvr_lmt3 As Single
        ' chkCover returns its results through ByRef arguments. Only the text is used here; the
        ' topping thickness and the three limits are computed but not printed.
        chkCover(failcover, failcvrtxt, mesh_topping_thk, mesh_cvr_lmt1, mesh_cvr_lmt2, mesh_cvr_lmt3)
        ' Row 0 is reserved for the cover message and stays blank when chkCover returns no text,
        ' so the data always starts at row 1.
        If failcvrtxt <> "" Then
            C1_FillTableCell(tbl, 0, 0, " ***" & failcvrtxt, Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        C1_FillTableCell(tbl, 1, 0, "Overall slab depth", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.slab_h, "# mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)

        C1_FillTableCell(tbl, 2, 0, "Concrete characteristic strength", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 2, 1, Format(m_rd.PRISAVIA.slab_fcu, "# N/mm²"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 2, 2, "Concrete wet density", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 2, 3, Format(m_rd.PRISAVIA.slab_rhoW, "# kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)

        C1_FillTableCell(tbl, 3, 0, "Modular ratio", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 3, 1, Format(m_rd.PRISAVIA.slab_alpha, "#.##"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 3, 2, "Concrete dry density", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 3, 3, Format(m_rd.PRISAVIA.slab_rhoD, "# kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' curr_row points at the last filled row and is incremented before every write. Starting
        ' at 3 makes the first optional row land on row 4.
        curr_row = 3
        ' A bar diameter of zero means no bars: one row reading "NONE". Otherwise a heading row is
        ' followed by diameter/yield and soffit-distance rows, taking three rows in all.
        If m_rd.PRISAVIA.bar_dia = 0 Then
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Bar reinforcement ", Font_Bold, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, "NONE", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Bar reinforcement : ", Font_Bold, AlignHorzEnum.Near, 1, 1)
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Diameter ", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.PRISAVIA.bar_dia, "# mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 2, "Yield strength", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.PRISAVIA.bar_py, "# N/mm²"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Distance from slab soffit", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.PRISAVIA.bar_yr, "# mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH Then
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Mesh reinforcement : ", Font_Bold, AlignHorzEnum.Near, 1, 1)
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Mesh ", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, strMesh, Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 2, "Yield strength", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.PRISAVIA.mesh_py, "# N/mm²"), Font_Regular, AlignHorzEnum.Near, 1, 1)

            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Cover to Mesh", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.PRISAVIA.mesh_cover, "# mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 2, "Mesh Layers", Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' Only layer values 1 and 2 have text. Any other value leaves the value cell empty.
            If (m_rd.PRISAVIA.mesh_layer = 1) Then
                C1_FillTableCell(tbl, curr_row, 3, "Single", Font_Regular, AlignHorzEnum.Near, 1, 1)
            ElseIf (m_rd.PRISAVIA.mesh_layer = 2) Then
                C1_FillTableCell(tbl, curr_row, 3, "Double", Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If
        Else
            ' For fibre slabs the "Fibre reinforcement" heading is added only when bars were
            ' listed above, as a separator from the bar rows. With no bars, the fibre quantities
            ' follow directly.
            If m_rd.PRISAVIA.bar_dia <> 0 Then
                curr_row = curr_row + 1
                C1_FillTableCell(tbl, curr_row, 0, "Fibre reinforcement : ", Font_Bold, AlignHorzEnum.Near, 1, 1)
                curr_row = curr_row + 1
                C1_FillTableCell(tbl, curr_row, 0, "Fibermesh 150", Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 2, "Novomesh CMD", Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            Else
                curr_row = curr_row + 1
                C1_FillTableCell(tbl, curr_row, 0, "Fibermesh 150", Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 2, "Novomesh CMD", Font_Regular, AlignHorzEnum.Near, 1, 1)
                C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If
        End If

        ' End-anchorage and shear-connector rows are omitted entirely when curVersion is 2.
        If (m_rd.PRISAVIA.curVersion <> 2) Then
            Dim stud_anchor As String
            If (m_rd.PRISAVIA.stud_use) Then
                stud_anchor = "YES"
            Else
                stud_anchor = "NO"
            End If
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Account for End Anchorage", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, stud_anchor, Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 2, "Shear connectors per rib", Font_Regular, AlignHorzEnum.Near, 1, 1)
            If Not (m_rd.PRISAVIA.stud_use) Then
                C1_FillTableCell(tbl, curr_row, 3, "N/A", Font_Regular, AlignHorzEnum.Near, 1, 1)
            Else
                C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.PRISAVIA.stud_no, "0 "), Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If

            ' The diameter row depends on stud_no being non-zero, not on stud_use, so a non-zero
            ' stud count with stud_use off still adds a row showing "N/A".
            If (m_rd.PRISAVIA.stud_no <> 0) Then
                curr_row = curr_row + 1
                C1_FillTableCell(tbl, curr_row, 0, "Diameter of Shear Connectors", Font_Regular, AlignHorzEnum.Near, 1, 1)
                If Not (m_rd.PRISAVIA.stud_use) Then
                    C1_FillTableCell(tbl, curr_row, 1, "N/A", Font_Regular, AlignHorzEnum.Near, 1, 1)
                Else
                    C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.PRISAVIA.stud_dia, "# mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)
                End If
            End If
        End If
        ' A screed depth of zero gives a single "N/A" row. A non-zero depth also prints the screed
        ' density.
        If m_rd.PRISAVIA.slab_hs = 0 Then
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Screeds", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, "N/A", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            curr_row = curr_row + 1
            C1_FillTableCell(tbl, curr_row, 0, "Screed depth", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 1, Format(m_rd.PRISAVIA.slab_hs, "#0 mm"), Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 2, "Screed density", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, curr_row, 3, Format(m_rd.PRISAVIA.slab_RhoS, "# kg/m³"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        ' The table is rendered only after every conditional row is in place, so its final row
        ' count is known.
        Doc.RenderBlock(tbl)
    End Sub
    ''' <summary>
    ''' Checks the mesh cover against the concrete topping above the deck. It returns a failure flag
    ''' and a message through ByRef arguments: errors set the flag, advisory notes leave it False.
    ''' </summary>
    Private Sub chkCover(ByRef failcvr As Boolean, ByRef txtcvr As String, ByRef topping_thk As Single, ByRef mesh_lmt1 As Single, ByRef mesh_lmt2 As Single, ByRef mesh_lmt3 As Single)

        failcvr = False
        txtcvr = ""
        ' Flag and text are reset before the fibre exit, so fibre slabs always return no message.
        ' The topping thickness and limits are left as the caller passed them.
        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.rtFibre Then Exit Sub

        ' A mesh code of four characters or fewer uses limits of 2, 3 and 4 bar diameters. Longer
        ' codes use 3, 5 and 8. For example, mesh_dia 7 gives 14/21/28 or 21/35/56.
        If Len(m_rd.PRISAVIA.mesh_type) <= 4 Then
            mesh_lmt1 = 2 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt2 = 3 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt3 = 4 * m_rd.PRISAVIA.mesh_dia
        Else
            mesh_lmt1 = 3 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt2 = 5 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt3 = 8 * m_rd.PRISAVIA.mesh_dia
        End If

        ' The topping is the slab depth minus the deck depth. Decks whose name starts with CF70,
        ' CF60 or CF80 lose a further 15 mm.
        topping_thk = m_rd.PRISAVIA.slab_h - m_rd.PRISAVIA.deck_h
        If Left$(m_rd.deckDetails.Name, 4) = "CF70" Or Left$(m_rd.deckDetails.Name, 4) = "CF60" Or Left$(m_rd.deckDetails.Name, 4) = "CF80" Then topping_thk = topping_thk - 15

        ' The checks run from strictest to loosest and the first match wins. Example: slab 130,
        ' deck 60, CF60 gives topping 55; with short-code limits 14/21/28 the thresholds are
        ' 41/34/27. A cover of 45 is an error ("between 25mm and 41mm"), 36 needs nesting and
        ' lacing bars, and 30 needs nesting only.
        If m_rd.PRISAVIA.mesh_cover < 25 Then
            failcvr = True
            txtcvr = "Error: Cover inadequate - should not be less than 25mm"
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt1 Then
            failcvr = True
            ' When topping minus the first limit is 25 mm or less, no valid cover range exists
            ' above the 25 mm minimum, so a different message is used instead of quoting an
            ' impossible range.
            If topping_thk - mesh_lmt1 <= 25 Then
                txtcvr = "Error: Cover to mesh reinforcement is too large for the thickness of topping"
            Else
                txtcvr = "Error: Cover to mesh reinforcement should be between 25mm and " & CStr(topping_thk - mesh_lmt1) & "mm"
            End If
            ' The remedy advice is added to both error messages, separated by a blank line.
            txtcvr = txtcvr & vbLf & vbLf & "Either reduce the cover, increase the slab thickness or try a shallower profile."
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt2 Then
            txtcvr = "NOTE: Nesting of mesh reinforcement and use of lacing bars at laps may be required for the construction of the slab"
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt3 Then
            ' The nesting note is suppressed for the one listed project version index. Every other
            ' version gets it.
            If m_rd.curProject.version <> PRISAVIA.modGLB.curVersion_index.PellenexUnitsBS_V2_COMPOSITE_INDEX_TKN_BY_ROOT Then txtcvr = "NOTE: Nesting of mesh reinforcement may be required for the construction of the slab"
        End If
    End Sub
    ''' <summary>
    ''' Renders three tables in sequence: the numbered notes, the deck profile inertias and area,
    ''' and the composite inertias, shear bond coefficients and concrete volume.
    ''' </summary>
    Private Sub PrintSectionProperties(ByVal Doc As C1PrintDocument)
        Dim tbl As RenderTable = New RenderTable(Doc)
        Dim curr_row As Integer

        tbl = C1_FillTable(Doc, "SECTION PROPERTIES :", Font_Caption2, 10, New String() {"100%"})
        C1_FillTableCell(tbl, 0, 0, " ***NOTE - 1: All values of inertia are expressed in steel units", Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' A typeofdeck of 0 selects cracked inertia in note 2, the "Effective area" label and the
        ' long-term cracked inertia row. Any other value selects the average inertia throughout,
        ' so the note always matches the row printed below.
        If m_rd.PRISAVIA.typeofdeck = 0 Then
            C1_FillTableCell(tbl, 1, 0, " ***NOTE - 2: Cracked inertia is used for deflection calculations for the composite stage", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            C1_FillTableCell(tbl, 1, 0, " ***NOTE - 2: Average inertia is used for deflection calculations for the composite stage", Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        C1_FillTableCell(tbl, 2, 0, " ***NOTE - 3: Cracked dynamic inertia is used for natural frequency calculations", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(tbl)

        curr_row = 0

        tbl = C1_FillTable(Doc, "DECK PROFILE:", Font_Caption4, 30, New String() {"30%", "20%", "30%", "20%"})
        C1_FillTableCell(tbl, 0, 0, "Sagging Inertia, Ixx ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' Dividing by 10000 converts mm4/m to the cm4/m shown in the format; for example,
        ' 12,345,678 becomes 1234.568. The deck values keep three decimals, while the composite
        ' values are rounded to whole numbers.
        C1_FillTableCell(tbl, 0, 1, Format(m_rd.PRISAVIA.deck_Ix / 10000, "0.000 cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        If (m_rd.PRISAVIA.typeofdeck = 0) Then
            C1_FillTableCell(tbl, 0, 2, "Effective area of profile ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            C1_FillTableCell(tbl, 0, 2, "Area of profile (Net), Ap ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        C1_FillTableCell(tbl, 0, 3, Format(m_rd.PRISAVIA.deck_ap, "# mm²/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)

        C1_FillTableCell(tbl, 1, 0, "Hogging Inertia, Iyy ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.Ixh / 10000, "0.000 cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(tbl)

        tbl = C1_FillTable(Doc, "COMPOSITE:", Font_Caption4, 30, New String() {"30%", "20%", "30%", "20%"})
        C1_FillTableCell(tbl, 0, 0, "Inertia, Ixx - Uncracked", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 0, 1, Format(m_rd.PRISAVIA.slab_Ixu / 10000, "# cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 0, 2, "Cracked", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 0, 3, Format(m_rd.PRISAVIA.slab_Ixc / 10000, "# cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        If (m_rd.PRISAVIA.typeofdeck = 0) Then
            C1_FillTableCell(tbl, 1, 0, "Cracked inertia (long-term)", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.deck_Ix_Long / 10000, "# cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            C1_FillTableCell(tbl, 1, 0, "Average inertia", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.slab_Ix_mean / 10000, "# cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        C1_FillTableCell(tbl, 1, 2, "Cracked inertia (dynamic)", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 1, 3, Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000, "# cm4/m"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 2, 0, "Shear bond coefficients - Mr ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        C1_FillTableCell(tbl, 2, 1, Format(m_rd.PRISAVIA.deck_Mr, "#.00"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' A non-zero Kr is shown to six decimals. Zero is printed as a plain "0" instead of
        ' 0.000000, and the label is the same in both branches.
        If m_rd.PRISAVIA.deck_Kr <> 0 Then
            C1_FillTableCell(tbl, 2, 2, "Kr ", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, 2, 3, Format(m_rd.PRISAVIA.deck_Kr, "0.000000"), Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            C1_FillTableCell(tbl, 2, 2, "Kr ", Font_Regular, AlignHorzEnum.Near, 1, 1)
            C1_FillTableCell(tbl, 2, 3, Format(m_rd.PRISAVIA.deck_Kr, "0 "), Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        C1_FillTableCell(tbl, 3, 0, "Concrete volume ", Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The unit is appended outside the format string, so the number keeps three decimals
        ' followed by " m³/m/m".
        C1_FillTableCell(tbl, 3, 1, Format(m_rd.PRISAVIA.slab_vcd, "0.000 ") & " m³/m/m", Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(tbl)
    End Sub

End Class
