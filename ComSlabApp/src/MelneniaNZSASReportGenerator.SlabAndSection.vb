' Renders two sections of a composite slab report into a C1PrintDocument: a table of concrete slab
' inputs and a set of section property tables. PrintConcreteSlabData builds a caption from slab
' type, grade and reinforcement, asks chkCover for any cover message to place in row 0, then fills
' rows through a running counter whose final count depends on the bar, mesh or fibre, anchorage
' and screed options. PrintSectionProperties emits three tables in order: notes, deck profile and
' composite. All values are read from m_rd and ProjectManager.Project, and each table is committed
' with Doc.RenderBlock only after it is fully filled.
Imports C1.C1PrintDocument
Imports C1.C1PrintDocument.RenderStyle
Imports C1.C1PrintDocument.RenderText
Imports C1.C1PrintDocument.RenderTable

Imports ComSlabController
Imports PRISAVIA
Imports GLib
Imports ComSlabRes
Imports Sci.Graphics

Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

#Region "Print Concrete Slab Data"

    ''' <summary>
    ''' Builds and renders the concrete slab table; the rows after row 4 are not fixed, so each
    ''' optional block advances the row counter before it writes.
    ''' </summary>
    Private Sub PrintConcreteSlabData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim tbl As New C1.C1PrintDocument.RenderTable(Doc)
        Dim value As String = m_rd.PRISAVIA.mesh_type
        ' The mesh name shown in both the caption and the mesh row is the display value of the
        ' project's mesh type, which replaces the value first read from m_rd.
        Dim meshType As MeshEnumType = ProjectManager.GetMeshEnumType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_type)
        value = meshType.DisplayValue

        Dim LWC As String
        ' Only a slab_type of 1 is labelled lightweight; any other value, including 0, is labelled
        ' normal weight.
        If m_rd.PRISAVIA.slab_type = 1 Then
            LWC = "(Light Weight Concrete ;"
        Else
            LWC = "(Normal Weight Concrete ;"
        End If

        Dim grd As String
        grd = " Grade " & m_rd.PRISAVIA.slab_class & ";"

        Dim top As String
        ' The caption ends with either the mesh name or the two fibre dosages; Str adds a leading
        ' space for a non-negative number, so a novoMesh of 5 reads "NovoMesh  5)".
        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH Then
            top = " Mesh : " & value & ")"
        Else
            top = " Fibre Reinforced : FibreMesh " & Format(m_rd.fibre_details.fibreMesh, "0.0") & _
                " NovoMesh " & Str(m_rd.fibre_details.novoMesh) & ")"
        End If

        ' Four columns of label, value, label, value at 30/20/30/20 percent of the width.
        tbl = C1_FillTable(Doc, "Concrete Slab " & LWC & grd & top, Font_Caption2, 20, _
                            New String() {"30%", "20%", "30%", "20%"})

        Dim failcvr As Boolean
        Dim txtcvr As String = ""
        Dim topping_thk, mesh_lmt1, mesh_lmt2, mesh_lmt3 As Single

        ' Only txtcvr is used here; the failure flag, topping thickness and mesh limits are
        ' returned but not printed.
        Call chkCover(failcvr, txtcvr, topping_thk, mesh_lmt1, mesh_lmt2, mesh_lmt3)

        ' An empty message leaves row 0 blank, which is always the case for fibre slabs because
        ' chkCover exits early.
        If txtcvr <> "" Then
            Call C1_FillTableCell(tbl, 0, 0, " ***" & txtcvr, Font_Regular, 0, 1, 1)
        End If

        'Row 1: Overall depth
        Call C1_FillTableCell(tbl, 1, 0, "Overall slab depth", Font_Regular, 0, 1, 1)
        ' The "#" placeholder drops a zero value, so a depth of 0 prints as " mm" rather than "0
        ' mm".
        Call C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.slab_h, "# mm"), Font_Regular, 0, 1, 1)

        'Row 2: Concrete strength, wet den
        Call C1_FillTableCell(tbl, 2, 0, "Concrete characteristic strength", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 2, 1, Format(m_rd.PRISAVIA.slab_fck, "# N/mm²"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 2, 2, "Concrete wet density", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 2, 3, Format(m_rd.PRISAVIA.slab_rhoW, "# kg/m³"), Font_Regular, 0, 1, 1)

        'Row 3: Concrete  Modular ratio : long / short
        Call C1_FillTableCell(tbl, 3, 0, "Modular ratio (Long)", Font_Regular, 0, 1, 1)
        ' The long and short modular ratios come from the project concrete data rather than from
        ' m_rd.PRISAVIA.
        Call C1_FillTableCell(tbl, 3, 1, Format(ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_L, "#.##"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 3, 2, "Modular ratio (Short)", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 3, 3, Format(ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_S, "#.##"), Font_Regular, 0, 1, 1)

        'Row 4: Modular ratio, dry density
        Call C1_FillTableCell(tbl, 4, 0, "Modular ratio", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 4, 1, Format(m_rd.PRISAVIA.slab_alpha, "#.##"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 4, 2, "Concrete dry density", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 4, 3, Format(m_rd.PRISAVIA.slab_rhoD, "# kg/m³"), Font_Regular, 0, 1, 1)

        ' Rows 0 to 4 are fixed; the counter holds the last row written and every later block
        ' increments it before filling.
        Dim row As Integer = 4

        'Row 5: Bar reinforcement
        Dim mystr As String
        ' A bar diameter of zero prints a single "None" row; otherwise a bold header and two
        ' detail rows follow.
        If m_rd.PRISAVIA.bar_dia = 0 Then
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Bar reinforcement ", Font_Bold, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, "None", Font_Regular, 0, 1, 1)
        Else
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Bar reinforcement : ", Font_Bold, 0, 1, 1)
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Diameter ", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, Format(m_rd.PRISAVIA.bar_dia, "# mm"), Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 2, "Yield strength", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 3, Format(m_rd.PRISAVIA.bar_py, "# N/mm²"), Font_Regular, 0, 1, 1)

            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Distance from slab soffit", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, Format(m_rd.PRISAVIA.bar_yr, "# mm"), Font_Regular, 0, 1, 1)

        End If

        ' Mesh slabs get a bold header and two detail rows.
        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH Then
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Mesh reinforcement : ", Font_Bold, 0, 1, 1)
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Mesh ", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, value, Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 2, "Yield strength", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 3, Format(m_rd.PRISAVIA.mesh_py, "# N/mm²"), Font_Regular, 0, 1, 1)

            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Cover to Mesh", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, Format(m_rd.PRISAVIA.mesh_cover, "# mm"), Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 2, "Mesh Layers", Font_Regular, 0, 1, 1)
            ' Only layer counts of 1 and 2 are named; any other value leaves the cell empty.
            If m_rd.PRISAVIA.mesh_layer = 1 Then
                Call C1_FillTableCell(tbl, row, 3, "Single", Font_Regular, 0, 1, 1)
            ElseIf m_rd.PRISAVIA.mesh_layer = 2 Then
                Call C1_FillTableCell(tbl, row, 3, "Double", Font_Regular, 0, 1, 1)
            End If
        Else
            ' With bars present a bold header separates the fibre dosages from the bar rows;
            ' without bars the dosage row follows the "None" row directly.
            If m_rd.PRISAVIA.bar_dia <> 0 Then
                row = row + 1
                Call C1_FillTableCell(tbl, row, 0, "Fibre reinforcement : ", Font_Bold, 0, 1, 1)
                row = row + 1
                Call C1_FillTableCell(tbl, row, 0, "Fibermesh 150", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 2, "Novomesh CMD", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), Font_Regular, 0, 1, 1)
            Else
                row = row + 1
                Call C1_FillTableCell(tbl, row, 0, "Fibermesh 150", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 2, "Novomesh CMD", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, row, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), Font_Regular, 0, 1, 1)
            End If
        End If

        ' The anchorage and shear connector rows are skipped entirely when curVersion is 2.
        If m_rd.PRISAVIA.curVersion <> 2 Then
            Dim st_use As String
            If m_rd.PRISAVIA.stud_use = True Then
                st_use = "Yes"
            Else
                st_use = "No"
            End If
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Account for End Anchorage", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, st_use, Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 2, "Shear connectors per rib", Font_Regular, 0, 1, 1)
            If m_rd.PRISAVIA.stud_use = True Then
                Call C1_FillTableCell(tbl, row, 3, Format(m_rd.PRISAVIA.stud_no, "0 "), Font_Regular, 0, 1, 1)
            Else
                Call C1_FillTableCell(tbl, row, 3, "N/A", Font_Regular, 0, 1, 1)
            End If
            ' The diameter row appears whenever stud_no is non-zero, even when stud_use is false,
            ' and then shows "N/A".
            If m_rd.PRISAVIA.stud_no <> 0 Then
                row = row + 1
                Call C1_FillTableCell(tbl, row, 0, "Diameter of Shear Connectors", Font_Regular, 0, 1, 1)
                If m_rd.PRISAVIA.stud_use = True Then
                    Call C1_FillTableCell(tbl, row, 1, Format(m_rd.PRISAVIA.stud_dia, "# mm"), Font_Regular, 0, 1, 1)
                Else
                    Call C1_FillTableCell(tbl, row, 1, "N/A", Font_Regular, 0, 1, 1)
                End If
            End If
        End If

        ' A screed depth of zero prints one "N/A" row instead of the depth and density pair.
        If m_rd.PRISAVIA.slab_hs = 0 Then
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Screeds", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, "N/A", Font_Regular, 0, 1, 1)
        Else
            row = row + 1
            Call C1_FillTableCell(tbl, row, 0, "Screed depth", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 1, Format(m_rd.PRISAVIA.slab_hs, "#0 mm"), Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 2, "Screed density", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, row, 3, Format(m_rd.PRISAVIA.slab_RhoS, "# kg/m³"), Font_Regular, 0, 1, 1)
        End If

        ' Example count: bars present, mesh, studs in use and a screed give rows 5 to 7 for bars,
        ' 8 to 10 for mesh, 11 and 12 for studs and 13 for the screed, so 14 rows in all.
        Call Doc.RenderBlock(tbl)

    End Sub

    ''' <summary>
    ''' Works out the topping thickness and three cover limits from the mesh diameter and returns a
    ''' single error or note through txtcvr; for fibre slabs the thickness and limits are left
    ''' untouched.
    ''' </summary>
    Private Sub chkCover(ByRef failcvr As Boolean, ByRef txtcvr As String, ByRef topping_thk As Single, ByRef mesh_lmt1 As Single, _
                         ByRef mesh_lmt2 As Single, ByRef mesh_lmt3 As Single)

        failcvr = False
        txtcvr = ""

        ' Fibre slabs have no mesh cover to check, so they leave with no failure and an empty
        ' message.
        If m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.rtFibre Then Exit Sub
        ' A single layer uses 2, 3 and 4 mesh diameters, any other layer count uses 3, 5 and 8; an
        ' 8 mm single-layer mesh gives 16, 24 and 32 mm.
        If m_rd.PRISAVIA.mesh_layer = 1 Then
            mesh_lmt1 = 2 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt2 = 3 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt3 = 4 * m_rd.PRISAVIA.mesh_dia
        Else
            mesh_lmt1 = 3 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt2 = 5 * m_rd.PRISAVIA.mesh_dia
            mesh_lmt3 = 8 * m_rd.PRISAVIA.mesh_dia
        End If
        'mesh_lmt1 = 2 mesh spacing from bottom 
        'mesh_lmt2 = 2 mesh spacing from top
        'mesh_lmt3 = 4 mesh spacing from top
        topping_thk = m_rd.PRISAVIA.slab_h - m_rd.PRISAVIA.deck_h

        ' Topping is overall depth less deck height, reduced by 15 mm more for deck names starting
        ' with these prefixes; for example 130 less 60 gives 70, and a CF60 deck brings it to 55.
        If Left(m_rd.deckDetails.Name, 4) = "CF70" Or Left(m_rd.deckDetails.Name, 4) = "CF60" Or _
        Left(m_rd.deckDetails.Name, 4) = "CF80" Then topping_thk = topping_thk - 15

        ' Checks run in order and the first match wins; with 55 mm topping and 8 mm single mesh,
        ' 20 mm cover fails the minimum, 45 mm exceeds 55 less 16 = 39, 35 mm exceeds 55 less 24 =
        ' 31 and 30 mm exceeds 55 less 32 = 23.
        If m_rd.PRISAVIA.mesh_cover < 25 Then
            failcvr = True
            txtcvr = "Error: Cover inadequate - should not be less than 25mm"
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt1 Then
            failcvr = True
            ' When the upper bound is 25 mm or less no cover can satisfy both limits, so the
            ' message reports the cover as too large instead of giving a range.
            If topping_thk - mesh_lmt1 <= 25 Then
                txtcvr = "Error: Cover to mesh reinforcement is too large for the thickness of topping"
            Else
                txtcvr = "Error: Cover to mesh reinforcement should be between 25mm and " & _
                        CStr(topping_thk - mesh_lmt1) & "mm"
            End If
            ' Both error wordings get the same advice, separated by a blank line made of two line
            ' feeds.
            txtcvr = txtcvr & vbLf & vbLf & "Either reduce the cover, increase the slab thickness or try a shallower profile."
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt2 Then
            ' Notes leave failcvr false; only the first two branches mark a failure.
            txtcvr = "Note: Nesting of mesh reinforcement and use of lacing bars at laps may be required for the construction of the slab"
        ElseIf m_rd.PRISAVIA.mesh_cover > topping_thk - mesh_lmt3 Then
            'Allow 4 mesh spacing with root 2 layout.
            If m_rd.curProject.version = CType(2, PRISAVIA.modGLB.curVersion_index) Then
            Else
                ' This nesting note is suppressed when the project version equals index 2.
                txtcvr = "Note: Nesting of mesh reinforcement may be required for the construction of the slab"
            End If
        End If

    End Sub

#End Region
#Region "Print Section Properties"
    ''' <summary>
    ''' Renders a notes table, then a deck profile table, then a composite table, each committed
    ''' before the next is built.
    ''' </summary>
    Private Sub PrintSectionProperties(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        'Print section properties
        Dim tbl As New C1.C1PrintDocument.RenderTable(Doc)

        ' A single full-width column holds the three notes.
        tbl = C1_FillTable(Doc, "Section Properties", Font_Caption2, 10, _
                            New String() {"100%"})

        Call C1_FillTableCell(tbl, 0, 0, " *** Note - 1: All values of inertia are expressed in steel units", Font_Regular, 0, 1, 1)
        ' A typeofdeck of 0 selects cracked inertia and any other value average inertia; the same
        ' test picks row 1 of the composite table below.
        If m_rd.PRISAVIA.typeofdeck = 0 Then
            Call C1_FillTableCell(tbl, 1, 0, " *** Note - 2: Cracked inertia is used for deflection calculations for the composite stage", Font_Regular, 0, 1, 1)
        Else
            Call C1_FillTableCell(tbl, 1, 0, " *** Note - 2: Average inertia is used for deflection calculations for the composite stage", Font_Regular, 0, 1, 1)
        End If
        Call C1_FillTableCell(tbl, 2, 0, " *** Note - 3: Cracked dynamic inertia is used for natural frequency calculations", Font_Regular, 0, 1, 1)

        Call Doc.RenderBlock(tbl)

        Dim row As Integer = 0
        tbl = C1_FillTable(Doc, "Deck Profile", Font_Caption4, 30, _
                    New String() {"30%", "20%", "30%", "20%"})


        'Row 1: Inertia Ix and Cross sectional area of the deck
        Call C1_FillTableCell(tbl, 0, 0, "Sagging Inertia, Iy", Font_Regular, 0, 1, 1)
        ' Inertias are divided by 10000 to convert mm⁴/m to cm⁴/m, so 1,234,500 prints as 123.450.
        Call C1_FillTableCell(tbl, 0, 1, Format(m_rd.PRISAVIA.deck_Ix / 10000, "0.000 cm⁴/m"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 0, 2, "Area of profile (Net), Ap ", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 0, 3, Format(m_rd.PRISAVIA.deck_ap, "# mm²/m"), Font_Regular, 0, 1, 1)

        'Row 2: Inertia In the event of Hogging moment and Effective area: deck_ape
        Call C1_FillTableCell(tbl, 1, 0, "Hogging Inertia, Iy ", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.Ixh / 10000, "0.000 cm⁴/m"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 1, 2, "Effective area of profile ", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 1, 3, Format(m_rd.PRISAVIA.deck_ape, "#0.00 mm²/m"), Font_Regular, 0, 1, 1)

        Call Doc.RenderBlock(tbl)

        tbl = C1_FillTable(Doc, "Composite", Font_Caption4, 30, _
                   New String() {"30%", "20%", "30%", "20%"})

        'Row 1: Uncracked and cracked inertia
        Call C1_FillTableCell(tbl, 0, 0, "Inertia, Iy - Uncracked", Font_Regular, 0, 1, 1)
        ' Composite inertias print with no decimals, so 1,234,567 divided by 10000 prints as 123.
        Call C1_FillTableCell(tbl, 0, 1, Format(m_rd.PRISAVIA.slab_Ixu / 10000, "# cm⁴/m"), Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 0, 2, "Inertia, Iy - Cracked", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 0, 3, Format(m_rd.PRISAVIA.slab_Ixc / 10000, "# cm⁴/m"), Font_Regular, 0, 1, 1)

        'Row 2: Ixc_long  ,   Ixc_short
        If m_rd.PRISAVIA.typeofdeck = 0 Then
            ' This cell pairs with the note chosen above, giving long-term cracked inertia for
            ' typeofdeck 0 and mean inertia otherwise.
            Call C1_FillTableCell(tbl, 1, 0, "Cracked inertia (long-term)", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.deck_Ix_Long / 10000, "# cm⁴/m"), Font_Regular, 0, 1, 1)
        Else
            Call C1_FillTableCell(tbl, 1, 0, "Average inertia", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, 1, 1, Format(m_rd.PRISAVIA.slab_Ix_mean / 10000, "# cm⁴/m"), Font_Regular, 0, 1, 1)
        End If
        Call C1_FillTableCell(tbl, 1, 2, "Cracked inertia (dynamic)", Font_Regular, 0, 1, 1)
        Call C1_FillTableCell(tbl, 1, 3, Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000, "# cm⁴/m"), Font_Regular, 0, 1, 1)

        'Row 3: Kr, Mr and Tau uuRd
        If m_rd.BendingMeth = 1 Then
            ' A BendingMeth of 1 shows Mr and Kr, any other value shows Tau; the Mr or Tau pair is
            ' hidden when the client equals 2, while Kr is still printed.
            If MelneNiaResourcesManager.Client <> CType(2, SciMelneNiaUIClient) Then
                Call C1_FillTableCell(tbl, 2, 0, "Shear bond coefficients - Mr ", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, 2, 1, Format(m_rd.PRISAVIA.deck_Mr, "#.00"), Font_Regular, 0, 1, 1)
            End If
            Call C1_FillTableCell(tbl, 2, 2, "Kr", Font_Regular, 0, 1, 1)
            Call C1_FillTableCell(tbl, 2, 3, Format(m_rd.PRISAVIA.deck_Kr, "0.000000"), _
                                Font_Regular, 0, 1, 1)
        Else
            If MelneNiaResourcesManager.Client <> CType(2, SciMelneNiaUIClient) Then
                Call C1_FillTableCell(tbl, 2, 0, "Shear bond coefficients - Tau ", Font_Regular, 0, 1, 1)
                Call C1_FillTableCell(tbl, 2, 1, Format(m_rd.PRISAVIA.deck_tauuRD, "0.00"), Font_Regular, 0, 1, 1)
            End If
        End If
        ' The volume always goes in row 3, so row 2 stays empty when the Tau pair is hidden.
        Call C1_FillTableCell(tbl, 3, 0, "Concrete volume ", Font_Regular, 0, 1, 1)
        ' The unit is appended after formatting, so a volume of 0.1234 prints as "0.123  m³/m/m".
        Call C1_FillTableCell(tbl, 3, 1, Format(m_rd.PRISAVIA.slab_vcd, "0.000 ") & " m³/m/m", Font_Regular, 0, 1, 1)

        ' All four composite rows are rendered together once the bending method branch has filled
        ' row 2.
        Call Doc.RenderBlock(tbl)

    End Sub
#End Region

End Class
