' Builds an AS/NZS 2327 composite slab report into a C1PrintDocument from the report data in m_rd.
' generateEurocodesReport is the entry point. It first replaces missing values in m_rd, then sets
' the page header and footer, then writes the job details and the input-data sections in a fixed
' order. It adds the stage results only for full output. Each section builds a RenderTable with
' OutputBase.C1_FillTable, fills cells by row and column, and appends the table with
' Doc.RenderBlock, so sections appear in the order the methods are called. The field S1 is shared
' scratch text that several methods overwrite and then read back.
Imports C1.C1PrintDocument
Imports C1.C1PrintDocument.RenderObject
Imports System.Windows.Forms
Imports ComSlabApp.CommonGeneral
Imports ComSlabRes


Partial Public Class MelneniaNZSASReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Scratch label shared across methods. printOputptHdngSection writes PASS/FAIL and verdict
    ''' text into it, and PrintFloorPlanData writes the profile span type into it. Each method reads
    ''' it back only after setting it, except that a spanType outside 1 to 3 leaves whatever text
    ''' the previous section stored.
    ''' </summary>
    Private S1 As String = ""

    Public Const SIMPLE As Short = 2
    Public Const FE As Short = 1
    Private nospans As Integer
    Private jj As Integer = 0
    Private fac As Single

    ''' <summary>
    ''' The report data goes to the base class; every method below reads and, in ValidateReportData,
    ''' modifies it through m_rd.
    ''' </summary>
    Sub New(ByVal myReportData As MelneniaReportData)
        MyBase.New(myReportData)
    End Sub

    ''' <summary>
    ''' Returns True after writing the report into C1Doc. The order matters: validation runs first
    ''' so the string fields used in concatenation, Trim and table cells are never Nothing by the
    ''' time any section reads them. Summary output ends after the input data, while full output
    ''' also appends the construction and normal stage sections.
    ''' </summary>
    Function generateEurocodesReport(ByVal C1Doc As C1PrintDocument) As Boolean
        'm_rd contains all the data
        If ValidateReportData() = True Then
            '------------------------------------------------------------------------------------------------------------------------------
            ouputPageSettingsHeaderFooter(C1Doc)
            'job details
            OutJobDetails(C1Doc)
            '------------------------------------------------------------------------------------------------------------------------------
            Eurocodes_outInputData(C1Doc)
            '------------------------------------------------------------------------------------------------------------------------------
            If ReportCommonData.m_OutReportType = ReportCommonData.OutType.FullOutput Then
                Eurocodes_ConStage_melneNia(C1Doc)
                Eurocodes_NorStage_melneNia(C1Doc)
            End If

            '------------------------------------------------------------------------------------------------------------------------------
            Return True
        Else
            ' The message box is modal, so report generation waits for the user; C1Doc gets no
            ' content on this path.
            MsgBox("No report will be generated")
            Return False
        End If

    End Function


    ''' <summary>
    ''' Margins are set before anything is rendered so that every page, including the first, uses
    ''' them.
    ''' </summary>
    Private Sub ouputPageSettingsHeaderFooter(ByVal Doc As C1PrintDocument)
        Doc.PageSettings.Margins.Top = 20
        Doc.PageSettings.Margins.Bottom = 20
        Doc.PageSettings.Margins.Left = 50
        Doc.PageSettings.Margins.Right = 50

        Dim title As String = "AS/NZS 2327"
        ' The page header combines the deck name with the code title. The [@@PageNo@@] and
        ' [@@PageCount@@] tags are C1PrintDocument placeholders that are replaced with the current
        ' page number and total page count when the document is laid out.
        Doc.PageHeader.RenderObject = OutputBase.C1_Title(Doc, m_rd.deckDetails.Name, title, "Page [@@PageNo@@] of [@@PageCount@@]", OutputBase.Font_Regular, False)
        ' The footer shows the full file path in an 8-point font, while the job details table
        ' further down shows only the file name.
        Doc.PageFooter.RenderObject = OutputBase.C1_Footer(Doc, "File Name: " & m_rd.FilePath, "v" & MelneNiaResourcesManager.Version, New Font(OutputBase.fnt, 8, FontStyle.Regular), True)
    End Sub

    ''' <summary>
    ''' Renders three tables one after another: a one-row title line, a five-row grid of job fields,
    ''' and a one-row checker/file line. In the middle grid only rows 1 to 4 are filled, so row 0
    ''' stays empty and separates it from the title line.
    ''' </summary>
    Private Sub OutJobDetails(ByVal Doc As C1PrintDocument)

        Dim render_table As RenderTable
        render_table = New C1.C1PrintDocument.RenderTable(Doc)
        ' The arguments are the title text, the title font, the row count and the column widths as
        ' percentages that add up to 100.
        render_table = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"30%", "40%", "30%"})
        OutputBase.C1_FillTableCell(render_table, 0, 0, "Northwind ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 1, MelneNiaResourcesManager.ReportTitle, OutputBase.Font_Regular, AlignHorzEnum.Far, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 2, "v" & MelneNiaResourcesManager.Version, OutputBase.Font_Regular, AlignHorzEnum.Center, 1, 1)
        Doc.RenderBlock(render_table)

        '--------------------------------------------------------------------------------------------------------------------                
        render_table = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 5, New String() {"20%", "40%", "20%", "20%"})
        OutputBase.C1_FillTableCell(render_table, 1, 0, "Job Reference:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 1, m_rd.PrRef, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 2, "Date:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' Date and time come from DateTime.Now when the report is generated, not from the data
        ' file. "dd/M/yyyy" pads the day to two digits but not the month, and "H:mm:ss" uses a
        ' 24-hour clock with an unpadded hour.
        OutputBase.C1_FillTableCell(render_table, 1, 3, Format(DateTime.Now, "dd/M/yyyy"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 2, 0, "Deck Reference:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' IIf evaluates both branches before choosing one, so Trim(m_rd.deckDetails.Name) runs
        ' even when DeckRef is shown; deckDetails must therefore be set for every client. The deck
        ' name is used for the kSciClientsoft client, and DeckRef for all others.
        OutputBase.C1_FillTableCell(render_table, 2, 1, IIf(MelneNiaResourcesManager.Client = SciMelneNiaUIClient.kSciClientsoft, Trim(m_rd.deckDetails.Name), m_rd.DeckRef), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 2, "Time:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 3, Format(DateTime.Now, "H:mm:ss"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 3, 0, "Company Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 1, m_rd.company, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 2, "Job No: ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 3, m_rd.JobNo, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 4, 0, "Client Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 1, m_rd.client, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 2, "Calcs By:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 3, m_rd.Engr, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(render_table)
        '--------------------------------------------------------------------------------------------------------------------                
        '--------------------------------------------------------------------------------------------------------------------                
        render_table = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"20%", "40%", "20%", "20%"})
        OutputBase.C1_FillTableCell(render_table, 0, 0, "Checked By:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The value cell is filled with an empty string so the row keeps the same four-column
        ' layout as the file name cell beside it.
        OutputBase.C1_FillTableCell(render_table, 0, 1, "", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 2, "File Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' Path.GetFileName keeps only the part after the last directory separator; an empty
        ' FilePath, which ValidateReportData ensures in place of Nothing, yields an empty cell.
        OutputBase.C1_FillTableCell(render_table, 0, 3, System.IO.Path.GetFileName(m_rd.FilePath), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(render_table)
        '--------------------------------------------------------------------------------------------------------------------                
    End Sub

   

    ''' <summary>
    ''' Normalises m_rd in place before anything is rendered. Each text field that is Nothing
    ''' becomes an empty string, floorType defaults to ftGround, and design_code defaults to 0. The
    ''' changes stay in the report data after the report is finished.
    ''' </summary>
    Private Function ValidateReportData() As Boolean

        If IsNothing(m_rd.client) Then
            m_rd.client = ""
        End If

        If IsNothing(m_rd.clientName) Then
            m_rd.clientName = ""
        End If

        If IsNothing(m_rd.company) Then
            m_rd.company = ""
        End If

        If IsNothing(m_rd.DeckRef) Then
            m_rd.DeckRef = ""
        End If

        If IsNothing(m_rd.Engr) Then
            m_rd.Engr = ""
        End If

        If IsNothing(m_rd.FileName) Then
            m_rd.FileName = ""
        End If

        If IsNothing(m_rd.FilePath) Then
            m_rd.FilePath = ""
        End If

        ' This default matters to printOputptHdngSection: for curVersion 2 in full output, a
        ' missing floor type produces the "Ground Floor" caption.
        If IsNothing(m_rd.floorType) = True Then
            m_rd.floorType = ReportCommonData.floor_type.ftGround
        End If


        If IsNothing(m_rd.PrRef) Then
            m_rd.PrRef = ""
        End If

        If IsNothing(m_rd.JobNo) Then
            m_rd.JobNo = ""
        End If

        If IsNothing(m_rd.curVersion_index) Then
            m_rd.curVersion_index = ""
        End If

        If IsNothing(m_rd.design_code) Then
            m_rd.design_code = 0
        End If

        If m_rd.PRISAVIA.NUMALL <> 0 Then
            For iSpanCount As Integer = 1 To m_rd.PRISAVIA.NUMALL
                Try

                Catch ex As Exception
                End Try
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the input-data part of the report as consecutive blocks: heading and results summary,
    ''' high concentrated load check, floor plan, profile, concrete slab, section properties and
    ''' loading. The order of these calls is the order the sections appear in the document. Being
    ''' Public, it can be called without ValidateReportData having run first, and in that case
    ''' fields may still be Nothing.
    ''' </summary>
    Public Sub Eurocodes_outInputData(ByVal Doc As C1PrintDocument)

        '----------------------------------------------------------------------------------------------------------------------------------
        printOputptHdngSection(Doc)

        '----------------------------------------------------------------------------------------------------------------------------------
        CheckHighConcentratedLoad(Doc)
        '----------------------------------------------------------------------------------------------------------------------------------

        '----------------------------------------------------------------------------------------------------------------------------------
        '                   Print  :    FLOOR  DATA
        '----------------------------------------------------------------------------------------------------------------------------------
        PrintFloorPlanData(Doc)

        '----------------------------------------------------------------------------------------------------------------------------------
        '                   Print  :    PROFILE  DATA
        '----------------------------------------------------------------------------------------------------------------------------------
        PrintProfileData(Doc)

        '----------------------------------------------------------------------------------------------------------------------------------
        '                   Print  :    CONCRETE  SLAB  DATA
        '----------------------------------------------------------------------------------------------------------------------------------

        PrintConcreteSlabData(Doc)

        '----------------------------------------------------------------------------------------------------------------------------------
        '                   Print  :    SECTION  PROPERTIES
        '----------------------------------------------------------------------------------------------------------------------------------
        PrintSectionProperties(Doc)

        '----------------------------------------------------------------------------------------------------------------------------------
        PrintLoadingData(Doc)

    End Sub

    ''' <summary>
    ''' Writes the output caption, a four-row summary of the unity factors and an overall verdict.
    ''' Summary output gets "Summary Output". In full output, curVersion 2 picks the ground or
    ''' basement caption from floorType, and any other version gets "Full Output". bSpecialOutput is
    ''' a local fixed at False, so only the plain captions are produced.
    ''' </summary>
    Private Sub printOputptHdngSection(ByVal Doc As C1PrintDocument)

        Dim render_table As RenderTable
        render_table = New C1.C1PrintDocument.RenderTable(Doc)


        Dim bSpecialOutput As Boolean = False


        If ReportCommonData.m_OutReportType = ReportCommonData.OutType.SummaryOutput Then
            If bSpecialOutput = True Then
                OutputBase.C1_Caption3(Doc, "Summary Output - Special Version")
            Else
                OutputBase.C1_Caption3(Doc, "Summary Output")
            End If
        Else
            If m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
                OutputBase.C1_Caption3(Doc, "Full Output - Ground Floor")
            ElseIf m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftBasement Then
                OutputBase.C1_Caption3(Doc, "Full Output - Basement Floor")
            Else
                If bSpecialOutput = True Then
                    OutputBase.C1_Caption3(Doc, "Full Output - Special Version")
                Else
                    OutputBase.C1_Caption3(Doc, "Full Output")
                End If

            End If
        End If
        '-----------------------------------------------------------------------------------------------------------------------------
        render_table = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Regular, 10, New String() {"30%", "20%", "30%", "20%"})
        '--------------------------------------------------------------------
        OutputBase.C1_Caption3Tight(Doc, "Note: Section Designed to AS/NZS 2327," & ComSlabController.ProjectManager.CurrentLocal.Name)


        ' worstUF starts at the construction stage factor and is raised to any larger factor from
        ' the later rows, so it ends as the maximum of all four checks.
        Dim worstUF As Single
        worstUF = m_rd.PRISAVIA.ufs_cs
        ' A unity factor strictly above 1 fails; exactly 1 passes. The comparison uses the
        ' unrounded value, so 1.004 shows as "1.00" in the next cell but still reads FAIL.
        If m_rd.PRISAVIA.ufs_cs > 1 Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(render_table, 1, 0, "Construction Stage:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 3, Format(m_rd.PRISAVIA.ufs_cs, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If m_rd.PRISAVIA.ufs_ns > worstUF Then
            worstUF = m_rd.PRISAVIA.ufs_ns
        End If
        If m_rd.PRISAVIA.ufs_ns > 1 Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(render_table, 2, 0, "Normal Stage:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 3, Format(m_rd.PRISAVIA.ufs_ns, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If m_rd.PRISAVIA.ufs_Fire > worstUF Then
            worstUF = m_rd.PRISAVIA.ufs_Fire
        End If
        If m_rd.PRISAVIA.ufs_Fire > 1 Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(render_table, 3, 0, "Fire Condition:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 3, Format(m_rd.PRISAVIA.ufs_Fire, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' Serviceability combines ufs_def and ufs_i2 into a single row by taking the larger of the
        ' two. The same maximum is used for the verdict text, the displayed factor and the update
        ' of worstUF.
        If Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2) > worstUF Then
            worstUF = Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2)
        End If
        If Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2) > 1 Then
            S1 = "UNSATISFACTORY"
        Else
            S1 = "SATISFACTORY"
        End If
        OutputBase.C1_FillTableCell(render_table, 4, 0, "Serviceability:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 4, 3, Format(Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2), "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        '--------------------------------------------------------------------
        Doc.RenderBlock(render_table)
        ' The section verdict depends only on the worst factor. For example, construction 0.80,
        ' normal 1.05, fire 0.60, ufs_def 0.90 and ufs_i2 0.70 give PASS, FAIL, PASS and
        ' SATISFACTORY in the rows, and worstUF 1.05 prints "Inadequate".
        If worstUF > 1 Then
            S1 = "Inadequate ***"
        Else
            S1 = "Adequate ***"
        End If

        OutputBase.C1_Caption3Tight(Doc, " *** Section " & S1)

    End Sub

    ''' <summary>
    ''' Renders the floor plan table. It first turns the numeric codes in m_rd.PRISAVIA into labels:
    ''' spanType 1/2/3 becomes S1, slab_continuity 0/1/2 becomes TyContSpan, and deck_Prop 0/1/2
    ''' becomes the propping text. Codes outside these values leave the label empty, or, for S1,
    ''' leave its earlier text.
    ''' </summary>
    Private Sub PrintFloorPlanData(ByVal Doc As C1PrintDocument)

        Dim render_table As RenderTable
        render_table = New C1.C1PrintDocument.RenderTable(Doc)

        Dim iRow As Integer
        Dim TyContSpan As String = ""

        If m_rd.PRISAVIA.spanType = 1 Then
            S1 = "Single"

        ElseIf m_rd.PRISAVIA.spanType = 2 Then
            S1 = "Double"
        ElseIf m_rd.PRISAVIA.spanType = 3 Then
            S1 = "Multi-span"
        End If

        If m_rd.PRISAVIA.slab_continuity = 0 Then
            TyContSpan = "Single"

        ElseIf m_rd.PRISAVIA.slab_continuity = 1 Then
            TyContSpan = "End"

        ElseIf m_rd.PRISAVIA.slab_continuity = 2 Then
            TyContSpan = "Internal"

        End If

        'deck Prop
        Dim deckPropE As String = ""
        Dim compType As String = ""
        If m_rd.PRISAVIA.deck_Prop = 0 Then
            deckPropE = "None"
        End If
        If m_rd.PRISAVIA.deck_Prop = 1 Then
            deckPropE = "Single (at 1/2 span)"
        End If
        If m_rd.PRISAVIA.deck_Prop = 2 Then
            deckPropE = "Double (at 1/3 span)"
        End If

        ' Any nonzero deck_Prop counts as propped in the table title, even though only values 1
        ' and 2 get a propping description.
        If m_rd.PRISAVIA.deck_Prop = 0 Then
            compType = "(unpropped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        Else
            compType = "(propped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        End If

        render_table = OutputBase.C1_FillTable(Doc, "Floor Plan Data " & compType, OutputBase.Font_Caption2, 30, _
                                          New String() {"30%", "20%", "30%", "20%"})

        ' For curVersion 2 no cells are filled, so only the titled but empty table is rendered.
        If m_rd.PRISAVIA.curVersion = 2 Then
        Else


            Dim s3, s4 As String

            ' For double spans, span1 and span2 are compared for exact equality. For example, 3.0
            ' and 3.0 give "Beam centres - equal" and "3.00 m", while 3.0 and 3.5 give "3.00 m,
            ' 3.50 m". "#.00" drops a leading zero, so 0.75 prints as ".75".
            If m_rd.PRISAVIA.spanType = 2 Then
                If m_rd.PRISAVIA.span1 = m_rd.PRISAVIA.span2 Then
                    s3 = "Beam centres - equal"
                    s4 = Format(m_rd.PRISAVIA.span1, "#.00 m")
                Else
                    s3 = "Beam centres - unequal"
                    s4 = Format(m_rd.PRISAVIA.span1, "#.00") & " m, " & Format(m_rd.PRISAVIA.span2, "#.00") & " m"

                End If
            Else
                ' Multi-span and single-span layouts both print the single span value; only the
                ' label differs.
                If m_rd.PRISAVIA.spanType = 3 Then
                    s3 = "Beam centres - equal"
                    s4 = Format(m_rd.PRISAVIA.span, "#.00 m")
                Else
                    s3 = "Beam centres"
                    s4 = Format(m_rd.PRISAVIA.span, "#.00 m")
                End If
            End If

            OutputBase.C1_FillTableCell(render_table, 0, 0, s3, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(render_table, 0, 1, s4, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)



            OutputBase.C1_FillTableCell(render_table, 0, 2, "Profile span type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(render_table, 0, 3, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(render_table, 1, 0, "Beam or wall width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The "#" placeholder shows nothing for zero, so a width of 0 prints as " mm"; other
            ' values round to whole millimetres.
            OutputBase.C1_FillTableCell(render_table, 1, 1, Format(m_rd.PRISAVIA.supwidth, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(render_table, 1, 2, "Propping", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(render_table, 1, 3, deckPropE, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            ' Row 2 is reserved for the prop width. Because iRow advances to 3 whether or not that
            ' row was filled, unpropped slabs leave row 2 blank and the concrete span type always
            ' sits in row 3, columns 2 and 3.
            iRow = 2
            If m_rd.PRISAVIA.deck_Prop <> 0 Then
                OutputBase.C1_FillTableCell(render_table, iRow, 0, "Prop width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(render_table, iRow, 1, Format(m_rd.PRISAVIA.propWidth, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If
            '--------------------------------------------------------------------------------------------------------------------
            iRow = iRow + 1
            OutputBase.C1_FillTableCell(render_table, iRow, 2, "Concrete span type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(render_table, iRow, 3, TyContSpan, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            '--------------------------------------------------------------------------------------------------------------------
            If m_rd.PRISAVIA.typeofdeck = 0 Then
                iRow = iRow + 1
                ' Only spanType 1 gets the simply supported note; double, multi-span and any other
                ' value get the partial continuity note.
                Select Case m_rd.PRISAVIA.spanType
                    Case 1
                        OutputBase.C1_FillTableCell(render_table, iRow, 0, "*** Note: Ends assumed simply supported", OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
                        '--------------------------------------------------------------------------------------------------------------------
                    Case Else
                        OutputBase.C1_FillTableCell(render_table, iRow, 0, "*** Note: Partial continuity assumed at supports", OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
                End Select
            End If
        End If
        '--------------------------------------------------------------------------------------------------------------------
        Doc.RenderBlock(render_table)

    End Sub

    ''' <summary>
    ''' Renders the deck profile dimensions as a grid of four rows with two label/value pairs per
    ''' row, titled with the deck name. Whole-millimetre "#" formats round, so a depth of 51.6
    ''' prints "52 mm". The crest width keeps one decimal place. The "0.00" formats for thickness
    ''' and weight keep the leading zero, so 0.9 prints "0.90 mm".
    ''' </summary>
    Private Sub PrintProfileData(ByVal Doc As C1PrintDocument)

        Dim render_table As RenderTable
        render_table = New C1.C1PrintDocument.RenderTable(Doc)
        Dim deckType As String = "(" & Trim(m_rd.deckDetails.Name) & " decking)"

        ' Thirty rows are allocated, but only rows 0 to 3 are filled.
        render_table = OutputBase.C1_FillTable(Doc, "Profile Data " & deckType, OutputBase.Font_Caption2, 30, _
                                          New String() {"30%", "20%", "30%", "20%"})

        OutputBase.C1_FillTableCell(render_table, 0, 0, "Depth", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 1, Format(m_rd.PRISAVIA.deck_h, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 2, "Pitch of deck ribs", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 0, 3, Format(m_rd.PRISAVIA.deck_st, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 1, 0, "Trough width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 1, Format(m_rd.PRISAVIA.deck_wtr, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 2, "Crest width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 1, 3, Format(m_rd.PRISAVIA.deck_wcr, "#.0 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 2, 0, "Nominal sheet thickness", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 1, Format(m_rd.PRISAVIA.deck_tn, "0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 2, "Design sheet thickness", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 2, 3, Format(m_rd.PRISAVIA.deck_t, "0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(render_table, 3, 0, "Deck weight", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 1, Format(m_rd.PRISAVIA.deck_wt, "0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 2, "Yield strength", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(render_table, 3, 3, Format(m_rd.PRISAVIA.deck_py, "# N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' This table is rendered straight after the floor plan block, matching the call order in
        ' Eurocodes_outInputData.
        Doc.RenderBlock(render_table)


    End Sub


End Class
