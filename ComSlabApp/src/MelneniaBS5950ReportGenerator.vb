' Writes the BS5950 input-data and result-summary sections of a composite slab report into a
' C1PrintDocument. BS5950_OutInputData is the entry point and calls each section writer in a fixed
' order, so the sections appear in the document in that order. Each writer builds a RenderTable
' with C1_FillTable, fills its cells from m_rd (its PRISAVIA results and deck details), then
' renders the block. The string S1 is reused as scratch text by several writers and is set before
' each read.
Imports C1.C1PrintDocument
Imports PRISAVIA
Imports GRIP

Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator


    Public Const SIMPLE As Short = 2
    Public Const FE As Short = 1
    Private nospans As Integer
    Private K1 As Single
    Private K2 As Single

    Private K3 As Single
    Private va1 As Single
    Private va3 As Single
    Private ufs_sls_sigma_sag As Single
    Private ufs_sls_sigma_hog As Single
    Private fac As Single
#Region "Output as defined by Dim i"

    ''' <summary>
    ''' The heading with the pass/fail summary is written first so the verdict leads the report,
    ''' followed by floor plan, profile, concrete slab, section property and loading data.
    ''' </summary>
    Public Sub BS5950_OutInputData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        printOputptHdngSection(Doc)
        PrintFloorPlanData(Doc)
        PrintProfileData(Doc)
        PrintConcreteSlabData(Doc)
        PrintSectionProperties(Doc)
        PrintLoadingData(Doc)
    End Sub

    ''' <summary>
    ''' Chooses a caption from the report type and floor type, then fills table rows 1 to 4 with one
    ''' unity factor each. A factor above 1 fails that check, and the overall verdict comes from the
    ''' largest of the four factors.
    ''' </summary>
    Private Sub printOputptHdngSection(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim RT As RenderTable = New RenderTable(Doc)
        Dim SpecialVersion As Boolean = False
        Dim i As Integer
        Dim m_maxufs As Single


        ' Is this a Special version (pass / fail on deflection only)
        'hard coded - this test performed elsewhere 
        If ReportCommonData.m_OutReportType = ReportCommonData.OutType.SummaryOutput Then
            If SpecialVersion Then
                C1_Caption3(Doc, "SUMMARY OUTPUT - SPECIAL VERSION")
            Else
                C1_Caption3(Doc, "SUMMARY OUTPUT")
            End If
        Else
            ' Floor-specific captions apply only when curVersion is 2 and the floor is ground or
            ' basement; every other full report gets a general caption.
            If m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
                C1_Caption3(Doc, "FULL OUTPUT - GROUND FLOOR")
            ElseIf m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftBasement Then
                C1_Caption3(Doc, "FULL OUTPUT - BASEMENT FLOOR")
            Else
                If SpecialVersion Then
                    C1_Caption3(Doc, "FULL OUTPUT - SPECIAL VERSION")
                Else
                    C1_Caption3(Doc, "FULL OUTPUT")
                End If
            End If
        End If
        RT = C1_FillTable(Doc, "", Font_Caption2, 10, New String() {"40%", "30%", "30%"})

        '----

        C1_Caption3(Doc, "NOTE: SECTION DESIGNED TO BRITISH STANDARDS")
        i = 5
        ' m_maxufs starts at the construction stage factor and is raised by each later stage. It
        ' ends as the largest of the four factors, e.g. 0.80, 1.05, 0.60 and 0.90 give 1.05.
        m_maxufs = m_rd.PRISAVIA.ufs_cs
        ' The test is strictly greater than 1, so a factor of exactly 1.00 still prints PASS.
        If m_rd.PRISAVIA.ufs_cs > 1 Then S1 = "FAIL" Else S1 = "PASS"
        C1_FillTableCell(RT, 1, 0, "Construction Stage:", Font_Caption2)
        C1_FillTableCell(RT, 1, 1, S1, Font_Caption2)
        C1_FillTableCell(RT, 1, 2, "Max Unity Factor = " & Format(m_rd.PRISAVIA.ufs_cs, "0.00"), Font_Caption2)

        '-----  
        If m_rd.PRISAVIA.ufs_ns > m_maxufs Then m_maxufs = m_rd.PRISAVIA.ufs_ns
        If m_rd.PRISAVIA.ufs_ns > 1 Then S1 = "FAIL" Else S1 = "PASS"
        C1_FillTableCell(RT, 2, 0, "Normal Stage:", Font_Caption2)
        C1_FillTableCell(RT, 2, 1, S1, Font_Caption2)
        C1_FillTableCell(RT, 2, 2, "Max Unity Factor = " & Format(m_rd.PRISAVIA.ufs_ns, "0.00"), Font_Caption2)

        '---- 
        If m_rd.PRISAVIA.ufs_Fire > m_maxufs Then m_maxufs = m_rd.PRISAVIA.ufs_Fire

        If m_rd.PRISAVIA.ufs_Fire > 1 Then S1 = "FAIL" Else S1 = "PASS"
        C1_FillTableCell(RT, 3, 0, "Fire Condition:", Font_Caption2)
        C1_FillTableCell(RT, 3, 1, S1, Font_Caption2)
        C1_FillTableCell(RT, 3, 2, "Max Unity Factor = " & Format(m_rd.PRISAVIA.ufs_Fire, "0.00"), Font_Caption2)
        Debug.Print(CStr(m_rd.PRISAVIA.ufs_Fire))
        '-----
        If m_rd.PRISAVIA.ufs_def > m_maxufs Then m_maxufs = m_rd.PRISAVIA.ufs_def
        ' Serviceability uses SATISFACTORY/UNSATISTACTORY wording instead of PASS/FAIL. Its factor
        ' still counts toward m_maxufs and so toward the overall verdict.
        If m_rd.PRISAVIA.ufs_def > 1 Then
            S1 = "UNSATISTACTORY"
        Else
            S1 = "SATISFACTORY"
        End If
        C1_FillTableCell(RT, 4, 0, "Serviceability:", Font_Caption2)
        If S1 = "UNSATISTACTORY" Then
            C1_FillTableCell(RT, 4, 1, S1, Font_Caption2)
        Else
            C1_FillTableCell(RT, 4, 1, S1, Font_Caption2)
        End If
        C1_FillTableCell(RT, 4, 2, "Max Unity Factor = " & Format(m_rd.PRISAVIA.ufs_def, "0.00"), Font_Caption2)

        Doc.RenderBlock(RT)
        ' Any single factor above 1 makes the whole section INADEQUATE, even if only
        ' serviceability exceeds it. With the example maximum of 1.05 the caption reads "***
        ' SECTION  INADEQUATE ***".
        If m_maxufs > 1 Then
            S1 = "INADEQUATE ***"
        Else
            S1 = "ADEQUATE ***"
        End If
        C1_Caption3(Doc, " *** SECTION  " & S1)
    End Sub

    ''' <summary>
    ''' Builds the floor plan table: span type, beam centres, support width, propping and an
    ''' optional note. Rows are skipped when curVersion is 2, so that report gets only the titled
    ''' table.
    ''' </summary>
    Private Sub PrintFloorPlanData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim RT As RenderTable = New RenderTable(Doc)
        Dim i As Integer

        'text to be displayed 
        Dim TextWidthLabel, TextWidthvalue, textPropping, TitleText As String

        ' Composite decking (typeofdeck 0) names its span type from conType, where 2 is continuous
        ' and any other value is simple. Non-composite decking uses spanType 1, 2 or 3 instead.
        If m_rd.PRISAVIA.typeofdeck = 0 Then 'composite deck
            Select Case m_rd.PRISAVIA.conType
                Case 2
                    S1 = "CONTINUOUS"
                Case Else 'simply supported
                    S1 = "SIMPLE"
            End Select
        Else    'non composite 
            If m_rd.PRISAVIA.spanType = 1 Then
                S1 = "SINGLE"
            ElseIf m_rd.PRISAVIA.spanType = 2 Then
                S1 = "DOUBLE"
            ElseIf m_rd.PRISAVIA.spanType = 3 Then
                S1 = "MULTIPLE"
            End If
        End If

        '-----Propping 
        textPropping = ""
        TitleText = ""
        ' deck_Prop values 0, 1 and 2 map to propping text; any other value leaves the text empty.
        ' The title below calls the construction propped for every non-zero value.
        If m_rd.PRISAVIA.deck_Prop = 0 Then textPropping = "NONE"
        If m_rd.PRISAVIA.deck_Prop = 1 Then textPropping = "SINGLE (at 1/2 span)"
        If m_rd.PRISAVIA.deck_Prop = 2 Then textPropping = "DOUBLE (at 1/3 span)"

        If m_rd.PRISAVIA.deck_Prop = 0 Then
            TitleText = "(unpropped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        Else
            TitleText = "(propped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        End If

        RT = C1_FillTable(Doc, "FLOOR PLAN DATA : " & TitleText, Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})
        ' For version 2 no cells are filled, and the empty titled table is still rendered at the
        ' end.
        If m_rd.PRISAVIA.curVersion = 2 Then
        Else
            ' Double spans show one value when both spans match, otherwise both values. For
            ' example, span1 3.0 and span2 3.5 give "3.00 m, 3.50 m". Multiple and single spans
            ' both use span.
            If m_rd.PRISAVIA.spanType = 2 Then
                If m_rd.PRISAVIA.span1 = m_rd.PRISAVIA.span2 Then
                    TextWidthLabel = "Beam centres - equal"
                    TextWidthvalue = Format(m_rd.PRISAVIA.span1, "#.00 m")
                Else
                    TextWidthLabel = "Beam centres - unequal"
                    TextWidthvalue = Format(m_rd.PRISAVIA.span1, "#.00") & " m, " & Format(m_rd.PRISAVIA.span2, "#.00") & " m"
                End If
            Else
                If m_rd.PRISAVIA.spanType = 3 Then
                    TextWidthLabel = "Beam centres - equal"
                    TextWidthvalue = Format(m_rd.PRISAVIA.span, "#.00 m")
                Else
                    TextWidthLabel = "Beam centres"
                    TextWidthvalue = Format(m_rd.PRISAVIA.span, "#.00 m")
                End If

            End If

            C1_FillTableCell(RT, 0, 0, TextWidthLabel, Font_Regular)
            C1_FillTableCell(RT, 0, 1, TextWidthvalue, Font_Regular)
            C1_FillTableCell(RT, 0, 2, "Span type", Font_Regular)
            C1_FillTableCell(RT, 0, 3, S1, Font_Regular)

            '-------
            C1_FillTableCell(RT, 1, 0, "Beam or wall width", Font_Regular)
            C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.supwidth, "# mm"), Font_Regular)
            C1_FillTableCell(RT, 1, 2, "Propping", Font_Regular)
            C1_FillTableCell(RT, 1, 3, textPropping, Font_Regular)
            '--
            i = 1
            If m_rd.PRISAVIA.deck_Prop <> 0 Then
                i = i + 1
                C1_FillTableCell(RT, i, 0, "Prop width", Font_Regular)
                C1_FillTableCell(RT, i, 1, Format(m_rd.PRISAVIA.propWidth, "# mm"), Font_Regular)
            End If

            '--
            If m_rd.PRISAVIA.typeofdeck = 0 Then ' composite decking 
                i = i + 1
                Select Case m_rd.PRISAVIA.spanType
                    Case 1
                        C1_FillTableCell(RT, i, 0, "***NOTE: Ends assumed simply supported", Font_Regular, , 4)
                    Case Else
                        C1_FillTableCell(RT, i, 0, "***NOTE: Partial continuity assumed at supports", Font_Regular, , 4)
                End Select

            End If
        End If
        Doc.RenderBlock(RT)
    End Sub

    ''' <summary>
    ''' Writes a four-row table with two label/value pairs per row, taken from the deck geometry and
    ''' material values in PRISAVIA. The title carries the trimmed deck name.
    ''' </summary>
    Private Sub PrintProfileData(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        'print out in table format the profile data of the slab
        Dim RT As RenderTable = New RenderTable(Doc)
        Dim TitleText As String

        'print heading 
        TitleText = "(" & Trim(m_rd.deckDetails.Name) & " decking)"
        RT = C1_FillTable(Doc, "PROFILE DATA : " & TitleText, Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})
        '-----Line 1
        C1_FillTableCell(RT, 0, 0, "Depth", Font_Regular)
        C1_FillTableCell(RT, 0, 1, Format(m_rd.PRISAVIA.deck_h, "# mm"), Font_Regular)
        C1_FillTableCell(RT, 0, 2, "Pitch of deck ribs", Font_Regular)
        C1_FillTableCell(RT, 0, 3, Format(m_rd.PRISAVIA.deck_st, "# mm"), Font_Regular)
        '-----Line 2 
        C1_FillTableCell(RT, 1, 0, "Trough width", Font_Regular)
        C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.deck_wtr, "# mm"), Font_Regular)
        C1_FillTableCell(RT, 1, 2, "Crest width", Font_Regular)
        ' Crest width keeps one decimal place, while the other dimensions round to whole
        ' millimetres.
        C1_FillTableCell(RT, 1, 3, Format(m_rd.PRISAVIA.deck_wcr, "#.0 mm"), Font_Regular)
        '----- Line 3
        C1_FillTableCell(RT, 2, 0, "Nominal sheet thickness", Font_Regular)
        ' Nominal and design thicknesses use two fixed decimals so thin gauges such as 0.90 mm
        ' stay readable, and the two values can be compared side by side.
        C1_FillTableCell(RT, 2, 1, Format(m_rd.PRISAVIA.deck_tn, "0.00 mm"), Font_Regular)
        C1_FillTableCell(RT, 2, 2, "Design sheet thickness", Font_Regular)
        C1_FillTableCell(RT, 2, 3, Format(m_rd.PRISAVIA.deck_t, "0.00 mm"), Font_Regular)
        '----- Line 4
        C1_FillTableCell(RT, 3, 0, "Deck weight", Font_Regular)
        ' Deck weight is shown as an area load in kN/m², and yield strength is rounded to a whole
        ' N/mm².
        C1_FillTableCell(RT, 3, 1, Format(m_rd.PRISAVIA.deck_wt, "0.00 kN/m²"), Font_Regular)
        C1_FillTableCell(RT, 3, 2, "Yield strength", Font_Regular)
        C1_FillTableCell(RT, 3, 3, Format(m_rd.PRISAVIA.deck_py, "# N/mm²"), Font_Regular)
        '-----------------
        Doc.RenderBlock(RT)
    End Sub

#End Region


End Class
