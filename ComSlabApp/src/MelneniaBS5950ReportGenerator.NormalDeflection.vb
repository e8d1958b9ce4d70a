' Renders the BS 5950 serviceability part of a composite slab report into a C1PrintDocument. It
' covers an imposed-load and a total deflection check, a dynamic sensitivity (frequency) check, a
' table of moment and deflection per station, and a table of support reactions. The methods read
' results already held in m_rd.PRISAVIA, derive the limits and verdicts from them, and format
' them. Each builds a RenderTable through the base class's C1_FillTable and C1_FillTableCell
' helpers, addressing cells by row and column, and then passes it to Doc.RenderBlock. The
' deflection method tracks its current row in the shared field jj, which it resets before each
' table.
Imports System.Math
Imports C1.C1PrintDocument
Imports ComSlabController.MetalDeckControl

Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator

#Region " REPORT and DOCUMENT"
#End Region


    ''' <summary>
    ''' Prints three tables in order: imposed-load deflection, total deflection, then dynamic
    ''' sensitivity. With no point loads (NUMALL and NUMALR both 0), a worked formula row is
    ''' inserted in the first and third tables, and the result moves one row down.
    ''' </summary>
    Private Sub nsPrntDeflectionCheck(Doc As C1PrintDocument)

        Dim myline As String = ""

        Dim t2 As New RenderTable(Doc)
        ' Ixc is used only in the printed imposed-load formula. For typeofdeck 0 it is the cracked
        ' value; otherwise it is the mean of slab_Ixu and slab_Ixc, e.g. (900 + 600) / 2 = 750.
        Dim Ixc As Single
        If m_rd.PRISAVIA.typeofdeck = 0 Then
            Ixc = m_rd.PRISAVIA.slab_Ixc
        Else
            Ixc = (m_rd.PRISAVIA.slab_Ixu + m_rd.PRISAVIA.slab_Ixc) / 2
        End If
        jj = 0
        ' The coefficient is only displayed, formatted to three places, so the formula text shows
        ' "0.013"; the reported deflections come from ns_def and ns_defD.
        myline = Format(0.013020833F, "0.000")
        Dim nstart As Integer = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType
        Dim coeff2 As String
        ' The "0.8 * " prefix is text in the imposed formula, shown when typeofdeck is 0 and
        ' conType is 2; the reported ns_def is not scaled here.
        If m_rd.PRISAVIA.typeofdeck = 0 And m_rd.PRISAVIA.conType = 2 Then
            coeff2 = "0.8 * "
        Else
            coeff2 = ""
        End If
        C1_Caption2(Doc, "DEFLECTION CHECK :", False)
        If m_rd.PRISAVIA.conType = 2 Then
            C1_Regular(Doc, "***NOTE: Deflections calculated using 20% end fixity", False, False)
        End If

        C1_Regular(Doc, "Allowable deflection ðmax-i under imposed loads, is the lesser of ", False, False)
        t2 = C1_FillTable(Doc, "", Font_Caption2, 20, {"50%", "20%", "10%", "20%"})
        C1_FillTableCell(t2, 2, 0, "1) Effective span/" + m_rd.PRISAVIA.lLoad_idL.ToString + " (= " + Format(m_rd.PRISAVIA.slab_Leff * 1000 / m_rd.PRISAVIA.lLoad_idL, "#.0 mm") + " ), and", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(t2, 3, 0, "2) Absolute maximum value (mm) = " + m_rd.PRISAVIA.lLoad_idLA.ToString, Font_Regular, AlignHorzEnum.Left, 1, 1)
        Dim defimp As Single
        ' The limit in mm is the smaller of span/ratio and the absolute cap; slab_Leff is in
        ' metres, hence the * 1000. Example: Leff 3.0 m with lLoad_idL 360 gives 8.33 mm, so with
        ' lLoad_idLA 20 the limit is 8.33 mm.
        defimp = Min(m_rd.PRISAVIA.slab_Leff * 1000 / m_rd.PRISAVIA.lLoad_idL, m_rd.PRISAVIA.lLoad_idLA)
        C1_FillTableCell(t2, 4, 0, "Imposed load deflection ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The label sits in row 4, after rows 2 and 3 hold the two limit clauses; from here jj
        ' points at the row that receives the result.
        jj = 4
        ' With no point loads, the closed-form formula goes on the label row and the result drops
        ' to the next row; otherwise the result shares the label row.
        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(t2, jj, 1, "= " + coeff2 + myline + " * " + Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp + m_rd.PRISAVIA.lLoad_sfi, "#.00") + " * (" + Format(m_rd.PRISAVIA.slab_Leff, "#.00") + "* 1000 )^4 / (205*" + Format(Ixc, "# ") + " )/1000", Font_Regular, AlignHorzEnum.Left, 3, 1)
            jj = jj + 1
        End If
        'Deflection check  
        If m_rd.PRISAVIA.ns_def > defimp Then
            ' A deflection exactly equal to the limit takes the SATISFACTORY branch and is printed
            ' with "<". The value spans columns 1–2 and the verdict sits in column 3.
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_def, "0.0 mm") + " ( > " + Format(defimp, "#.0 mm") + " )", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "UNSATISFACTORY", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
        Else
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_def, "0.0 mm") + " ( < " + Format(defimp, "#.0 mm") + " )", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "SATISFACTORY", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
        End If 
        jj = jj + 1
        ' With point loads, the row after the result gives ns_DiposMax, the position of maximum
        ' deflection measured from the left support.
        If Not (m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0) Then
            C1_FillTableCell(t2, jj, 1, "( at " + Format(m_rd.PRISAVIA.ns_DiposMax, "#0.00 m") + " from Left Hand Support )", Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If
        Doc.RenderBlock(t2)


        ' jj restarts for the total-deflection table, and the first limit clause goes in row 1.
        jj = 0
        C1_Regular(Doc, "Allowable total deflection ðmax-t, is the lesser of ", False, False)
        t2 = C1_FillTable(Doc, "", Font_Caption2, 20, {"50%", "20%", "10%", "20%"})

        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "1) Effective span/" + m_rd.PRISAVIA.lLoad_tdL.ToString + " or " + Format(m_rd.PRISAVIA.slab_Leff * 1000 / m_rd.PRISAVIA.lLoad_tdL, "#.0 mm") + ", and", Font_Regular, AlignHorzEnum.Left, 1, 1)
        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "2) " + m_rd.PRISAVIA.lLoad_tdLA.ToString + " mm ( SCI recommended absolute maximum value )", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Dim deftot As Single
        ' Same rule as the imposed limit, using the ratio lLoad_tdL and the cap lLoad_tdLA.
        deftot = Min((m_rd.PRISAVIA.slab_Leff * 1000 / m_rd.PRISAVIA.lLoad_tdL), m_rd.PRISAVIA.lLoad_tdLA)
        ' The prop-removal line appears only for a propped deck (deck_Prop nonzero), and the same
        ' test decides whether ns_defpr enters the total below.
        If m_rd.PRISAVIA.deck_Prop <> 0 Then
            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "Deflection due to prop removal ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_defpr, "0.0 mm") + "  (based on long-term value of inertia)", Font_Regular, AlignHorzEnum.Left, 3, 1)
        End If
        ' Only the printed note on which inertia applies differs between deck types; ns_def and
        ' ns_defA are the same fields either way.
        If m_rd.PRISAVIA.typeofdeck = 0 Then
            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "Deflection due to imposed loads ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_def, "0.0 mm") + "  (based on cracked inertia)", Font_Regular, AlignHorzEnum.Left, 3, 1)
            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "Additional deflection due to superimposed dead loads ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_defA, "0.0 mm") + " (based on cracked inertia)", Font_Regular, AlignHorzEnum.Left, 3, 1)
        Else
            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "Deflection due to imposed loads ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_def, "0.0 mm") + "  (based on average inertia)", Font_Regular, AlignHorzEnum.Left, 3, 1)

            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "Additional deflection due to superimposed dead loads ", Font_Regular, AlignHorzEnum.Left, 1, 1)
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_defA, "0.0 mm") + "  (based on average inertia)", Font_Regular, AlignHorzEnum.Left, 3, 1)
        End If
        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "Total deflection ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        Dim nstotx As Single
        ' Worked total with props: 2.1 + 4.0 + 1.5 = 7.6 mm; without props it is only ns_def +
        ' ns_defA. The propped formula cell spans three columns, the unpropped one a single
        ' column.
        If m_rd.PRISAVIA.deck_Prop <> 0 Then
            nstotx = m_rd.PRISAVIA.ns_defpr + m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_defpr, "0.0") + " + " + Format(m_rd.PRISAVIA.ns_def, "0.0") + " + " + Format(m_rd.PRISAVIA.ns_defA, "0.0"), Font_Regular, AlignHorzEnum.Left, 3, 1)
        Else
            nstotx = m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA
            C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_def, "0.0") + " + " + Format(m_rd.PRISAVIA.ns_defA, "0.0"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        End If

        'deflection check
        jj = jj + 1
        ' As with the imposed check, a total equal to deftot reports SATISFACTORY.
        If nstotx > deftot Then
            C1_FillTableCell(t2, jj, 1, "= " + Format(nstotx, "0.0 mm") + " ( > " + Format(deftot, "#.0 mm") + " )", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "UNSATISFACTORY", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
        Else
            C1_FillTableCell(t2, jj, 1, "= " + Format(nstotx, "0.0 mm") + " ( < " + Format(deftot, "#.0 mm") + " )", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "SATISFACTORY", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
        End If 
        Dim num As String = ""
        Dim varx As Single
        ' num holds the suffix appended to the dynamic deflection result.
        If m_rd.PRISAVIA.conType = 2 Then
            num = " (allowing 30% end fixity)"
        Else
            num = ""
        End If
        varx = 0.1
        Dim varimp As Single
        ' The dynamic load is 10% of the imposed parts lLoad_ilo and lLoad_ilp plus the full dead
        ' and superimposed items. For example, imposed 5.0 + 0 and dead items totalling 3.5 give
        ' 0.5 + 3.5 = 4.0. lLoad_sfi is grouped with imposed load in the earlier formula but taken
        ' at full weight here.
        varimp = varx * (m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) + m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlc + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_ssd

        ' coeff2 is reused with the prefix "0.7 * " for the dynamic formula; it is set before the
        ' total table is rendered but is read only in the next table.
        If m_rd.PRISAVIA.typeofdeck = 0 And m_rd.PRISAVIA.conType = 2 Then
            coeff2 = "0.7 * "
        Else
            coeff2 = ""
        End If
        Doc.RenderBlock(t2)

        jj = 0
        ' The third table starts at row 0. Under conType 2 two note rows are written instead of
        ' one, which shifts every later row down by one.
        t2 = C1_FillTable(Doc, "DYNAMIC SENSITIVITY :", Font_Caption2, 10, {"50%", "20%", "10%", "20%"})
        If m_rd.PRISAVIA.conType = 2 Then
            C1_FillTableCell(t2, jj, 0, "*** NOTE 1: loads are dead + super-imposed dead + 10% imposed", Font_Regular, AlignHorzEnum.Left, 3, 1)

            jj = jj + 1
            C1_FillTableCell(t2, jj, 0, "*** NOTE 2: vibration assessment based on 30% end fixity", Font_Regular, AlignHorzEnum.Left, 3, 1)
        Else
            C1_FillTableCell(t2, jj, 0, "*** NOTE: loads are dead + super-imposed dead + 10% imposed", Font_Bold, AlignHorzEnum.Left, 3, 1)
        End If
        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "Dynamic inertia (cracked section) ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' deck_Ix_dyn is divided by 10000 for display in cm4, so it is held in mm4; the raw value
        ' appears in the formula row below.
        C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000, "# cm4"), Font_Regular, AlignHorzEnum.Left, 1, 1)
        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "Maximum deflection ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Same no-point-load rule as the imposed table: the formula row is added and the result
        ' row moves down.
        If m_rd.PRISAVIA.NUMALL = 0 And m_rd.PRISAVIA.NUMALR = 0 Then
            C1_FillTableCell(t2, jj, 1, "= " + coeff2 + myline + " * " + Format(varimp, "#.00") + " * (" + Format(m_rd.PRISAVIA.slab_Leff, "#.00") + _
                         "* 1000 )^4 / (205*" + Format(m_rd.PRISAVIA.deck_Ix_dyn, "# ") + " )/1000", Font_Regular, AlignHorzEnum.Left, 3, 1)
            jj = jj + 1
        End If
        C1_FillTableCell(t2, jj, 1, "= " + Format(m_rd.PRISAVIA.ns_defD, "#0.00 mm") + num, Font_Regular, AlignHorzEnum.Left, 1, 1)
        jj = jj + 1
        C1_FillTableCell(t2, jj, 0, "Frequency ", Font_Regular, AlignHorzEnum.Left, 1, 1)

        ' The frequency is 18 / sqrt(ns_defD), with the deflection in mm; e.g. 4.00 mm gives 18 /
        ' 2 = 9.00 Hz. A zero deflection gives floating-point infinity rather than an exception.
        C1_FillTableCell(t2, jj, 1, "= 18 / √ " + Format(m_rd.PRISAVIA.ns_defD, "#0.00") + " )", Font_Regular, AlignHorzEnum.Left, 1, 1)
        jj = jj + 1
        ' The verdict and the printed "<" or ">" follow whether ufs_ll exceeds 1.0, not a direct
        ' comparison of the computed frequency with lLoad_NFL.
        If m_rd.PRISAVIA.ufs_ll > 1.0 Then
            C1_FillTableCell(t2, jj, 1, "= " + Format(18.0 / Sqrt(m_rd.PRISAVIA.ns_defD), "#0.00 Hz") + " ( < " + Format(m_rd.PRISAVIA.lLoad_NFL, "#.00 Hz") + ")", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "UNSATISFACTORY", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
        Else
            C1_FillTableCell(t2, jj, 1, "= " + Format(18.0 / Sqrt(m_rd.PRISAVIA.ns_defD), "#0.00 Hz") + " ( > " + Format(m_rd.PRISAVIA.lLoad_NFL, "#.00 Hz") + ")", Font_Regular, AlignHorzEnum.Left, 2, 1)
            C1_FillTableCell(t2, jj, 3, "SATISFACTORY", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
        End If
        Doc.RenderBlock(t2)
    End Sub

    ''' <summary>
    ''' Lists every station from 1 to GDAcompflor.cNumStation, with position, moment and deflection
    ''' taken from Fire_xi, Fire_Mi and Fire_di, under a bold header in row 0.
    ''' </summary>
    Private Sub nsPrintTableBMomentDProfiles(Doc As C1PrintDocument)
        Dim tb As New RenderTable(Doc)
        Dim num As Integer
        num = 0
        Dim ifi As Integer
        C1_Caption2(Doc, "Bending Moment and Deflection Profiles:")
        tb = C1_FillTable(Doc, 11, {"25%", "25%", "25%", "25%"})
        C1_SetTableRowHeight(tb, "22pix")
        C1_FillTableCell(tb, num, 0, " Station", Font_Bold)
        C1_FillTableCell(tb, num, 1, " Location (m)", Font_Bold)
        C1_FillTableCell(tb, num, 2, " Applied Moment(kNm)", Font_Bold)
        C1_FillTableCell(tb, num, 3, " Deflections (mm)", Font_Bold)
        tb.Body.Rows(num).Style.Borders.Bottom.Empty = False
        num = num + 1
        Dim hi As Integer = 0
        Dim i As Integer = 1
        ' num starts at 1 after the header and rises with i, so Rows(i) is the row just filled. hi
        ' counts stations so that the closing border can go on the last data row.
        Do While i <= (GDAcompflor.cNumStation)
            hi = hi + 1
            If i = 1 Then
                C1_FillTableCell(tb, num, 0, "LHS", Font_Regular)
            ElseIf i = (GDAcompflor.cNumStation) Then
                If m_rd.PRISAVIA.spanType = 1 Then
                    C1_FillTableCell(tb, num, 0, "RHS", Font_Regular)
                ElseIf m_rd.PRISAVIA.spanType = 2 Then
                    C1_FillTableCell(tb, num, 0, "Central Support", Font_Regular)
                Else
                    C1_FillTableCell(tb, num, 0, "1st. int. Support", Font_Regular)
                End If
            Else
                C1_FillTableCell(tb, num, 0, Str(i), Font_Regular)
            End If
            C1_FillTableCell(tb, num, 1, Format(m_rd.PRISAVIA.Fire_xi(i), "0.00"), Font_Regular)
            C1_FillTableCell(tb, num, 2, Format(m_rd.PRISAVIA.Fire_Mi(i), "0.0"), Font_Regular)
            C1_FillTableCell(tb, num, 3, Format(m_rd.PRISAVIA.Fire_di(i), "0.0"), Font_Regular)
            tb.Body.Rows(i).Style.Borders.Bottom.Empty = False
            num = num + 1
            i = i + 1
        Loop
        ' If cNumStation is 0 the loop never runs, hi stays 0, and the bottom border lands on the
        ' header row.
        i = hi
        DirectCast(tb, RenderObject).Style.Borders.AllEmpty = False
        tb.Columns(0).Style.Borders.AllEmpty = False
        tb.Columns(1).Style.Borders.AllEmpty = False
        tb.Columns(2).Style.Borders.AllEmpty = False
        tb.Columns(3).Style.Borders.AllEmpty = False
        tb.Body.Rows(i).Style.Borders.Bottom.Empty = False
        ' Gives every cell a small padding, with the unit argument passed as the literal 3.
        tb.StyleTableCell.Padding = New UnitRectangle(0.02, 0.02, 0.01, 0.01, 3)
        Doc.RenderBlock(tb)
    End Sub

    ''' <summary>
    ''' Builds a header row of support names, then locations in row 1 and reactions in row 2. A
    ''' single span (spanType 1) gets three columns; other span types get four, with the middle
    ''' support named according to whether spanType is 2.
    ''' </summary>
    Private Sub nsPrintTableSupportReactions(Doc As C1PrintDocument)
        Dim tb As New RenderTable(Doc)
        C1_Caption2(Doc, "Support Reactions:")
        If m_rd.PRISAVIA.spanType = 1 Then
            tb = C1_FillTable(Doc, 10, {"34%", "33%", "33%"})
            tb.Columns(2).Style.Borders.AllEmpty = False
            C1_FillTableCell(tb, 0, 1, "LH Support", Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 0, 2, "RH Support", Font_Regular, , 1, 1)
        Else
            tb = C1_FillTable(Doc, 10, {"25%", "25%", "25%", "25%"})
            tb.Columns(3).Style.Borders.AllEmpty = False
            If m_rd.PRISAVIA.spanType = 2 Then
                C1_FillTableCell(tb, 0, 1, "LH Support", Font_Regular, , 1, 1)
                C1_FillTableCell(tb, 0, 2, "Central Support", Font_Regular, , 1, 1)
                C1_FillTableCell(tb, 0, 3, "RH Support", Font_Regular, , 1, 1)
            Else
                C1_FillTableCell(tb, 0, 1, "LH Support", Font_Regular, , 1, 1)
                C1_FillTableCell(tb, 0, 2, "1st Internal Support", Font_Regular, , 1, 1)
                C1_FillTableCell(tb, 0, 3, "RH Support", Font_Regular, , 1, 1)
            End If
        End If
        C1_FillTableCell(tb, 1, 0, "Location (m)", Font_Regular, , 1, 1)
        C1_FillTableCell(tb, 1, 1, Format(m_rd.PRISAVIA.Fire_xi(1), "0.00"), Font_Regular, , 1, 1)
        jj = jj + 1
        C1_FillTableCell(tb, 2, 0, "Reaction (kN)", Font_Regular, , 1, 1)
        ' For a single span, the right support position is Fire_FibreSpan / 1000, shown in metres,
        ' and its reaction is the last station's Fire_Ri entry.
        If m_rd.PRISAVIA.spanType = 1 Then
            C1_FillTableCell(tb, 1, 1, Format(m_rd.PRISAVIA.Fire_xi(1), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 1, 2, Format(m_rd.PRISAVIA.Fire_FibreSpan / 1000, "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 2, 1, Format(m_rd.PRISAVIA.Fire_Ri(1), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 2, 2, Format(m_rd.PRISAVIA.Fire_Ri(GDAcompflor.cNumStation), "0.00"), Font_Regular, , 1, 1)
        End If
        ' For other span types, the middle support's location is the last station position, which
        ' the moment table labels as the central or first internal support. The right position
        ' again comes from Fire_FibreSpan / 1000, and reactions are read from Fire_Ri indices 1, 2
        ' and 3 in order.
        If m_rd.PRISAVIA.spanType <> 1 Then
            C1_FillTableCell(tb, 1, 1, Format(m_rd.PRISAVIA.Fire_xi(1), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 1, 2, Format(m_rd.PRISAVIA.Fire_xi(GDAcompflor.cNumStation), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 1, 3, Format(m_rd.PRISAVIA.Fire_FibreSpan / 1000, "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 2, 1, Format(m_rd.PRISAVIA.Fire_Ri(1), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 2, 2, Format(m_rd.PRISAVIA.Fire_Ri(2), "0.00"), Font_Regular, , 1, 1)
            C1_FillTableCell(tb, 2, 3, Format(m_rd.PRISAVIA.Fire_Ri(3), "0.00"), Font_Regular, , 1, 1)
        End If
        Dim i As Integer
        i = 0
        ' Adds bottom borders to rows 0–2 and full borders to columns 0–2; the last column of each
        ' layout got its borders when the table was created.
        Do While i <= 2
            tb.Body.Rows(i).Style.Borders.Bottom.Empty = False
            tb.Columns(i).Style.Borders.AllEmpty = False
            i = i + 1
        Loop
        Doc.RenderBlock(tb)
    End Sub


End Class
