' Builds the Eurocode design report for a composite slab into a C1PrintDocument from the report
' data the base class holds in m_rd. generateEurocodesReport is the entry point. It fills defaults
' into missing text fields, sets the page margins, header and footer, and writes the job details
' and the input data. Only for full output does it go on to the construction stage and normal
' stage sections. Each section method asks OutputBase for a RenderTable, fills cells by row and
' column, and appends it with Doc.RenderBlock, so the order of calls is the order in the document.
' Captions and notes written with the C1_Caption and C1_Regular helpers go to the document at the
' moment they are called, before any table built alongside them. The results are already computed
' in m_rd.PRISAVIA; this code formats them, works out a few totals, spans and ratios for display,
' and marks a check as failed when its unity factor is above 1.
Option Strict Off
Option Explicit On

Imports C1.C1PrintDocument
Imports ComSlabRes
Imports PRISAVIA
Imports OutputBase
Imports ComSlabController


''' <summary>
''' Eurocode version of the report generator. m_rd is not declared in this class, so it comes from
''' MelneniaBasicReportGenerator, which receives the report data through the constructor below.
''' </summary>
Public Class MelneniaEurocodesReportGenerator
    Inherits MelneniaBasicReportGenerator

    ''' <summary>
    ''' Text shared by several methods. printOputptHdngSection writes PASS, FAIL and verdict words
    ''' into it, PrintFloorPlanData writes the profile span type, and PrintLoadingData writes the "
    ''' (Actions)" suffix. Because it is a field, each method sees whatever the previous one left
    ''' until it assigns its own value.
    ''' </summary>
    Private S1 As String = ""
    ''' <summary>
    ''' Public Short constants with the values 2 and 1, written as hex literals. Each one sets a
    ''' different single bit.
    ''' </summary>
    Public Const SIMPLE As Short = &H2s
    Public Const FE As Short = &H1s

    'Local variables used in all subroutines
    Private nospans As Integer
    ''' <summary>
    ''' Class-level counter. The For loop in PrintLoadingData declares its own jj, which shadows
    ''' this field inside that loop.
    ''' </summary>
    Private jj As Integer = 0
    Private fac As Single


    ''' <summary>
    ''' Passes the report data to the base class. Every method below reads its inputs through m_rd,
    ''' so the data must be fully calculated before generateEurocodesReport is called.
    ''' </summary>
    Public Sub New(myReportData As MelneniaReportData)
        MyBase.New(myReportData)
    End Sub
    'The Main Eurocodes report

    Public Function generateEurocodesReport(ByVal C1Doc As C1.C1PrintDocument.C1PrintDocument) As Boolean

        ' ValidateReportData replaces missing text fields with defaults and, as written, returns
        ' True, so the sections below run once it completes.
        If ValidateReportData() Then
            'Page Settings-------------------------------------------------------
            ouputPageSettingsHeaderFooter(C1Doc)

            'Output Job Details--------------------------------------------------
            OutJobDetails(C1Doc)


            'Input Data Output---------------------------------------------------
            Eurocodes_outInputData(C1Doc)
            ' The output type is a shared setting on ReportCommonData, not part of m_rd. For
            ' summary output the report ends after the input data, which already includes the pass
            ' or fail summary table.
            If ReportCommonData.m_OutReportType = ReportCommonData.OutType.FullOutput Then
                'Construction Stage Output------------------------------------------
                Eurocodes_ConStage_melneNia(C1Doc)
                'Normal Stage Output------------------------------------------------
                Eurocodes_NorStage_melneNia(C1Doc)
            End If

            ' True tells the caller that the document now holds the report blocks.
            Return True

        End If

        ' The user sees a message box before False is returned, so this path must only be taken on
        ' an interactive thread.
        MsgBox("No report will be generated")

        Return False

    End Function
    ''' <summary>
    ''' Sets the margins and attaches the header and footer render objects. These apply to every
    ''' page, so this must run before any block is rendered.
    ''' </summary>
    Private Sub ouputPageSettingsHeaderFooter(Doc As C1.C1PrintDocument.C1PrintDocument)
        '******************************************************************************
        'Page margins
        'Header & Footer
        '******************************************************************************
        'Page Settings-------------------------------------------------------
        With Doc
            ' The top and bottom margins are 20 and the left and right margins are 50, in the
            ' document's default units.
            .PageSettings.Margins.Top = 20

            .PageSettings.Margins.Bottom = 20
            .PageSettings.Margins.Left = 50
            .PageSettings.Margins.Right = 50

            Dim title As String = "Eurocodes"

            ' The header carries the deck name, the fixed title "Eurocodes" and a page text
            ' containing tags for the page number and the page count, which are left for the
            ' document to fill in.
            .PageHeader.RenderObject = OutputBase.C1_Title(Doc, m_rd.deckDetails.Name, title, "Page [@@PageNo@@] of [@@PageCount@@]", OutputBase.Font_Regular, False)
            ' The footer shows the full FilePath and the version number in an 8-point regular face
            ' of OutputBase.fnt. The job table further down shows only the file name part of the
            ' path.
            .PageFooter.RenderObject = OutputBase.C1_Footer(Doc, "File Name: " & m_rd.FilePath, "v" & MelneNiaResourcesManager.Version, New Font(OutputBase.fnt, 8, FontStyle.Regular), True)

        End With
    End Sub

    ''' <summary>
    ''' Writes three stacked tables. The first is a three-column banner row, the second holds the
    ''' job reference, date, time, company, client and engineer, and the third is a single row with
    ''' an empty Checked By cell and the file name.
    ''' </summary>
    Private Sub OutJobDetails(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        ' C1_FillTable returns a new table built from the caption, caption font and column widths
        ' given as percentages, so the instance created on the line above is replaced here.
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"30%", "40%", "30%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Northwind ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, MelneNiaResourcesManager.ReportTitle, OutputBase.Font_Regular, AlignHorzEnum.Center, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "v" & MelneNiaResourcesManager.Version, OutputBase.Font_Regular, AlignHorzEnum.Far, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

        ' Filling starts at row 1, so row 0 of this five-row table stays blank and separates it
        ' from the banner.
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 5, New String() {"20%", "40%", "20%", "20%"})
        OutputBase.C1_FillTableCell(ctable, 1, 0, "Job Reference:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, m_rd.PrRef, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, "Date:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The date uses a two-digit day, a month without a leading zero and a four-digit year. The
        ' time cell below uses 24-hour hours without a leading zero. Each reads the clock
        ' separately when the report is built.
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(DateTime.Now, "dd/M/yyyy"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Deck Reference:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' The SCI client sees the trimmed deck name as the deck reference, and every other client
        ' sees m_rd.DeckRef. IIf evaluates both arguments whichever one it returns.
        OutputBase.C1_FillTableCell(ctable, 2, 1, IIf(MelneNiaResourcesManager.Client = SciMelneNiaUIClient.SCI, Trim(m_rd.deckDetails.Name), m_rd.DeckRef), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, "Time:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(DateTime.Now, "H:mm:ss"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Company Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, m_rd.company, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Job No: ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, m_rd.JobNo, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 0, "Client Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, m_rd.client, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 2, "Calcs By:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 3, m_rd.Engr, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"20%", "40%", "20%", "20%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Checked By:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, "", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "File Name:", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' Path.GetFileName keeps only the part after the last directory separator. An empty
        ' FilePath gives an empty cell.
        OutputBase.C1_FillTableCell(ctable, 0, 3, System.IO.Path.GetFileName(m_rd.FilePath), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

    End Sub


    ''' <summary>
    ''' Replaces Nothing in the text fields with empty strings, so that concatenations such as "File
    ''' Name: " &amp; FilePath and the table cells get a value. floorType falls back to ground floor
    ''' and design_code falls back to 0.
    ''' </summary>
    Private Function ValidateReportData() As Boolean

        'If the values are not defined initialize them with default values
        If IsNothing(m_rd.client) Then m_rd.client = ""
        If IsNothing(m_rd.clientName) Then m_rd.clientName = ""
        If IsNothing(m_rd.company) Then m_rd.company = ""
        If IsNothing(m_rd.DeckRef) Then m_rd.DeckRef = ""
        If IsNothing(m_rd.Engr) Then m_rd.Engr = ""
        If IsNothing(m_rd.FileName) Then m_rd.FileName = ""
        If IsNothing(m_rd.FilePath) Then m_rd.FilePath = ""
        If IsNothing(m_rd.floorType) Then m_rd.floorType = ReportCommonData.floor_type.ftGround
        If IsNothing(m_rd.PrRef) Then m_rd.PrRef = ""
        If IsNothing(m_rd.JobNo) Then m_rd.JobNo = ""
        If IsNothing(m_rd.curVersion_index) Then m_rd.curVersion_index = CInt("")
        If IsNothing(m_rd.design_code) Then m_rd.design_code = 0

        ' There is no failing branch, so the caller always goes on to build the report after the
        ' defaults are filled.
        Return True

    End Function

    ''' <summary>
    ''' Writes the input part of the report in a fixed order: the summary heading and verdict, an
    ''' optional warning about high concentrated loads, then the floor plan, profile, concrete slab,
    ''' section properties and loading tables.
    ''' </summary>
    Public Sub Eurocodes_outInputData(Doc As C1.C1PrintDocument.C1PrintDocument)
        'Print the input data

        printOputptHdngSection(Doc)

        ' Writes nothing unless the calculated transverse reinforcement for concentrated loads is
        ' non-zero. When it does write, the warning appears directly below the summary verdict.
        CheckHighConcentratedLoad(Doc)

        PrintFloorPlanData(Doc)
        PrintProfileData(Doc)
        PrintConcreteSlabData(Doc)
        PrintSectionProperties(Doc)
        PrintLoadingData(Doc)
    End Sub

    ''' <summary>
    ''' Writes the output caption, a National Annex note, a four-row table of stage results and a
    ''' final adequacy line. Every stage result is judged against a unity factor of 1.
    ''' </summary>
    Private Sub printOputptHdngSection(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        ' slambda_1 is False and stays False, so the captions used are "Summary Output" or one of
        ' the Full Output captions.
        Dim slambda_1 As Boolean = False

        If (ReportCommonData.m_OutReportType = ReportCommonData.OutType.SummaryOutput) Then
            If (slambda_1) Then
                C1_Caption3(Doc, "Summary Output - Special Version")
            Else
                C1_Caption3(Doc, "Summary Output")
            End If
        Else
            ' For curVersion 2 the caption names the floor type. Ground and basement floors get
            ' their own captions, and any other floor type, or any other version, gets plain "Full
            ' Output".
            If (m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftGround) Then
                C1_Caption3(Doc, "Full Output - Ground Floor")
            ElseIf (m_rd.PRISAVIA.curVersion = 2 And m_rd.floorType = ReportCommonData.floor_type.ftBasement) Then
                C1_Caption3(Doc, "Full Output - Basement Floor")
            Else
                If (slambda_1) Then
                    C1_Caption3(Doc, "Full Output - Special Version")
                Else
                    C1_Caption3(Doc, "Full Output")
                End If
            End If
        End If


        ' The table is created before the note is written, but it is only appended at the end of
        ' the method, so the note appears above it.
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Regular, 10, New String() {"30%", "20%", "30%", "20%"})

        ' New Zealand and "Rest Of The World" both report the UK National Annex. Every other
        ' locale puts its own name into the note, for example "...Eurocodes, Ireland National
        ' Annex".
        If ComSlabController.ProjectManager.CurrentLocal.Name = "New Zealand" Or ComSlabController.ProjectManager.CurrentLocal.Name = "Rest Of The World" Then
            OutputBase.C1_Caption3Tight(Doc, "Note: Section Designed to Eurocodes, UK National Annex")
        Else
            OutputBase.C1_Caption3Tight(Doc, "Note: Section Designed to Eurocodes, " & ComSlabController.ProjectManager.CurrentLocal.Name & " National Annex")
        End If
        Dim tablerw As Integer = 5
        ' Overall_max_ufs starts at the construction stage factor and is raised by each later
        ' check, so it ends as the worst factor of the four rows. Example: construction 0.80,
        ' normal 1.05, fire 0.60 and serviceability max(0.40, 0.90) = 0.90 give an overall 1.05,
        ' and the section is reported as Inadequate.
        Dim Overall_max_ufs As Single = m_rd.PRISAVIA.ufs_cs
        ' The test is strictly greater than 1, so a factor of exactly 1.00 is reported as PASS.
        If (m_rd.PRISAVIA.ufs_cs > 1) Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(ctable, 1, 0, "Construction Stage:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.ufs_cs, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If m_rd.PRISAVIA.ufs_ns > Overall_max_ufs Then
            Overall_max_ufs = m_rd.PRISAVIA.ufs_ns
        End If
        If (m_rd.PRISAVIA.ufs_ns > 1) Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(ctable, 2, 0, "Normal Stage:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.ufs_ns, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If m_rd.PRISAVIA.ufs_Fire > Overall_max_ufs Then
            Overall_max_ufs = m_rd.PRISAVIA.ufs_Fire
        End If
        If (m_rd.PRISAVIA.ufs_Fire > 1) Then
            S1 = "FAIL"
        Else
            S1 = "PASS"
        End If
        OutputBase.C1_FillTableCell(ctable, 3, 0, "Fire Condition:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, Format(m_rd.PRISAVIA.ufs_Fire, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The serviceability factor is the larger of ufs_def and ufs_i2. ufs_i2 is also the second
        ' case of the support interaction check in csPrntCombinedEffectsCheck, so both places
        ' report the same value.
        If (Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2)) > Overall_max_ufs Then
            Overall_max_ufs = Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2)
        End If
        If (Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2) > 1) Then
            ' Serviceability uses SATISFACTORY and UNSATISFACTORY instead of PASS and FAIL, but
            ' the threshold is the same.
            S1 = "UNSATISFACTORY"
        Else
            S1 = "SATISFACTORY"
        End If
        OutputBase.C1_FillTableCell(ctable, 4, 0, "Serviceability:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 2, "Max Unity Factor:", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 3, Format(Math.Max(m_rd.PRISAVIA.ufs_def, m_rd.PRISAVIA.ufs_i2), "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

        ' The verdict uses the same strict threshold as the rows above, so a worst factor of
        ' exactly 1 is still "Adequate".
        If (Overall_max_ufs > 1) Then
            S1 = "Inadequate ***"
        Else
            S1 = "Adequate ***"
        End If

        OutputBase.C1_Caption3Tight(Doc, " *** Section " & S1)
    End Sub


    ''' <summary>
    ''' Writes the floor plan table. Its caption says whether the deck is propped. For curVersion 2
    ''' the table is appended with only its caption and no cells.
    ''' </summary>
    Private Sub PrintFloorPlanData(Doc As C1.C1PrintDocument.C1PrintDocument)
        'print floor tables
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        'Span type
        If (m_rd.PRISAVIA.spanType = 1) Then
            ' spanType 1, 2 and 3 become the profile span text. For any other value S1 keeps the
            ' text assigned to it earlier.
            S1 = "Single"
        ElseIf (m_rd.PRISAVIA.spanType = 2) Then
            S1 = "Double"
        ElseIf (m_rd.PRISAVIA.spanType = 3) Then
            S1 = "Multi-span"
        End If

        Dim ConSpanType As String = ""

        ' The concrete span type comes from slab_continuity, not from spanType, so the profile and
        ' the concrete can be reported with different continuity.
        If (m_rd.PRISAVIA.slab_continuity = PRISAVIA_Constants.beam_end_condition.BEC_SS) Then
            ConSpanType = "Single"
        ElseIf (m_rd.PRISAVIA.slab_continuity = PRISAVIA_Constants.beam_end_condition.BEC_End) Then
            ConSpanType = "End"
        ElseIf (m_rd.PRISAVIA.slab_continuity = PRISAVIA_Constants.beam_end_condition.BEC_int) Then
            ConSpanType = "Internal"
        End If

        Dim propType As String = ""
        Dim propStr As String = ""

        ' deck_Prop 0, 1 and 2 get labels. Any other value leaves propType empty, but any non-zero
        ' value still counts as propped in the caption below.
        If (m_rd.PRISAVIA.deck_Prop = 0) Then propType = "None"
        If (m_rd.PRISAVIA.deck_Prop = 1) Then propType = "Single (at 1/2 span)"
        If (m_rd.PRISAVIA.deck_Prop = 2) Then propType = "Double (at 1/3 span)"

        If (m_rd.PRISAVIA.deck_Prop = 0) Then
            propStr = "(unpropped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        Else
            propStr = "(propped composite construction with " & Trim(m_rd.deckDetails.Name) & " decking)"
        End If

        ctable = OutputBase.C1_FillTable(Doc, "Floor Plan Data " & propStr, OutputBase.Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})

        ' Version 2 writes no floor plan cells at all, so nothing in the Else branch applies to
        ' it.
        If (m_rd.PRISAVIA.curVersion = 2) Then

        Else
            Dim beamCentres As String
            Dim beamSpan As String

            'Beam centres
            If (m_rd.PRISAVIA.spanType = 2) Then
                If (m_rd.PRISAVIA.span1 = m_rd.PRISAVIA.span2) Then
                    beamCentres = "Beam centres - equal"
                    beamSpan = Format(m_rd.PRISAVIA.span1, "#.00 m")
                Else
                    beamCentres = "Beam centres - unequal"
                    beamSpan = Format(m_rd.PRISAVIA.span1, "#.00") & " m, " & Format(m_rd.PRISAVIA.span2, "#.00") & " m"
                End If
            ElseIf (m_rd.PRISAVIA.spanType = 3) Then
                beamCentres = "Beam centres - equal"
                beamSpan = Format(m_rd.PRISAVIA.span, "#.00 m")
            Else
                beamCentres = "Beam centres"
                beamSpan = Format(m_rd.PRISAVIA.span, "#.00 m")
            End If

            OutputBase.C1_FillTableCell(ctable, 0, 0, beamCentres, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 1, beamSpan, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 2, "Profile span type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 3, S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 0, "Beam or wall width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The "# mm" pattern rounds to a whole number and shows nothing for zero, so a width
            ' of 0 prints as " mm".
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.supwidth, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 2, "Propping", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 3, propType, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            ' Row 2 holds the prop width only when the deck is propped. rw is advanced anyway, so
            ' unpropped decks have a blank row 2 and the concrete span type always sits in row 3.
            Dim rw As Integer = 2
            If m_rd.PRISAVIA.deck_Prop <> 0 Then
                OutputBase.C1_FillTableCell(ctable, rw, 0, "Prop width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.propWidth, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If

            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 2, "Concrete span type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 3, ConSpanType, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


            ' The continuity note is added only for single-span deck types and is merged across
            ' all four columns. A single profile span says the ends are simply supported, and
            ' double or multi-span says partial continuity is assumed.
            If (m_rd.PRISAVIA.typeofdeck = PRISAVIA_Constants.TYPEOFDECKS.SINGLESPANDECK) Then
                rw = rw + 1

                Select Case m_rd.PRISAVIA.spanType
                    Case 1 '= single
                        OutputBase.C1_FillTableCell(ctable, rw, 0, "*** Note: Ends assumed simply supported", OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
                    Case Else 'double and multi-span decks
                        OutputBase.C1_FillTableCell(ctable, rw, 0, "*** Note: Partial continuity assumed at supports", OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
                End Select
            End If
        End If

        Doc.RenderBlock(ctable) 'ctable

    End Sub

    ''' <summary>
    ''' Writes the profile geometry and material table. "# mm" rounds the depth, pitch and trough to
    ''' whole millimetres, the crest keeps one decimal, and the two sheet thicknesses keep two, so
    ''' 0.9 shows as "0.90 mm".
    ''' </summary>
    Private Sub PrintProfileData(Doc As C1.C1PrintDocument.C1PrintDocument)
        'Print Profile Data
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        Dim str As String
        str = "(" & Trim(m_rd.deckDetails.Name) & " decking.)"

        ctable = OutputBase.C1_FillTable(Doc, "Profile Data " & str, OutputBase.Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Depth", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.deck_h, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "Pitch of deck ribs", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 3, Format(m_rd.PRISAVIA.deck_st, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Trough width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_wtr, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, "Crest width", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.deck_wcr, "#.0 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Nominal sheet thickness", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.deck_tn, "0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, "Design sheet thickness", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.deck_t, "0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Deck weight", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.deck_wt, "0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Yield strength", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, Format(m_rd.PRISAVIA.deck_py, "# N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable


    End Sub

    ''' <summary>
    ''' Writes the concrete slab table. Its caption combines concrete type, grade and reinforcement.
    ''' The rows run from depth, strength and densities through bar, mesh or fibre reinforcement,
    ''' shear connectors and screed. Rows after row 3 are placed by the running counter rw, so
    ''' optional rows close up without gaps.
    ''' </summary>
    Private Sub PrintConcreteSlabData(Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        Dim txt As String
        Dim str2 As String
        Dim str3 As String
        Dim rw As Integer

        ' For a Eurocode project in New Zealand, seven mesh codes are extended with a suffix.
        ' Codes not listed pass through unchanged. The locale is read from the project's job
        ' properties, not from the CurrentLocal name used in the heading note.
        Dim meshStr As String = m_rd.PRISAVIA.mesh_type
        If ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" AndAlso ProjectManager.Project.Job_Props.iLocale = "New Zealand" Then
            Select Case meshStr
                Case "668" : meshStr = "668/84"
                Case "666" : meshStr = "666/132"
                Case "665" : meshStr = "665/147"
                Case "664" : meshStr = "664/188"
                Case "663" : meshStr = "663/208"
                Case "662" : meshStr = "662/265"
                Case "661" : meshStr = "661/295"
            End Select
        End If

        '-------------------------------------------------------------------------
        'Print Concrete Slab Data
        If (m_rd.PRISAVIA.slab_type = CONCRETE_TYPE.CT_SLWC) Then
            ' The caption lists concrete type, grade and reinforcement, separated by semicolons
            ' inside one pair of brackets.
            txt = "(Light Weight Concrete ;"
        Else
            txt = "(Normal Weight Concrete ;"
        End If
        str2 = " Grade " & m_rd.PRISAVIA.slab_class & ";"

        If (m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH) Then
            str3 = " Mesh : " & meshStr & ")"
        Else
            ' Str puts a leading space before a non-negative number, so the NovoMesh quantity
            ' prints with an extra space. The FibreMesh quantity is formatted to one decimal.
            str3 = " Fibre Reinforced : FibreMesh " & Format(m_rd.fibre_details.fibreMesh, "0.0") & " NovoMesh " & Str(m_rd.fibre_details.novoMesh) & ")"
        End If


        ctable = OutputBase.C1_FillTable(Doc, "Concrete Slab " & txt & str2 & str3, OutputBase.Font_Caption2, 20, New String() {"30%", "20%", "30%", "20%"})

        Dim failcvr As Boolean
        Dim txtcvr As String = ""
        Dim topping_thk As Single
        Dim mesh_lmt1 As Single
        Dim mesh_lmt2 As Single
        Dim mesh_lmt3 As Single

        ' chkCover sets the failure flag, the message and the limits it worked out through ByRef
        ' arguments. Only the message is used here.
        chkCover(failcvr, txtcvr, topping_thk, mesh_lmt1, mesh_lmt2, mesh_lmt3)

        ' When chkCover returns no message, row 0 of the table stays blank.
        If (txtcvr <> "") Then OutputBase.C1_FillTableCell(ctable, 0, 0, " ***" & txtcvr, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Overall slab depth", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.slab_h, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 0, "Concrete characteristic strength", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.slab_fck, "# N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 2, "Concrete wet density", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.slab_rhoW, "# kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 0, "Modular ratio", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.slab_alpha, "#.##"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Concrete dry density", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, Format(m_rd.PRISAVIA.slab_rhoD, "# kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' rw is set to the last fixed row, and every optional block increments it before writing,
        ' so each new row goes directly below the previous one.
        rw = 3
        ' A bar diameter of 0 means no bars and produces one "None" row. Otherwise a bold heading
        ' row is followed by a diameter and yield row and a distance from soffit row.
        If (m_rd.PRISAVIA.bar_dia = 0) Then
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Bar reinforcement ", OutputBase.Font_Bold, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, "None", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Bar reinforcement : ", OutputBase.Font_Bold, AlignHorzEnum.Near, 1, 1)
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Diameter ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.bar_dia, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 2, "Yield strength", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.PRISAVIA.bar_py, "# N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Distance from slab soffit", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.bar_yr, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        End If


        ' Mesh reinforcement takes three rows: a heading, mesh and yield, then cover and layers. A
        ' layer value other than single or double leaves the layers cell empty.
        If (m_rd.PRISAVIA.slab_reinfType = REINFORCEMENT_TYPE.RT_MESH) Then
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Mesh reinforcement : ", OutputBase.Font_Bold, AlignHorzEnum.Near, 1, 1)
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Mesh ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, meshStr, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 2, "Yield strength", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.PRISAVIA.mesh_py, "# N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Cover to Mesh", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.mesh_cover, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, rw, 2, "Mesh Layers", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            If m_rd.PRISAVIA.mesh_layer = PRISAVIA_Constants.MESHLAYER.SINGLE_LAYER_MESH Then
                OutputBase.C1_FillTableCell(ctable, rw, 3, "Single", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ElseIf (m_rd.PRISAVIA.mesh_layer = PRISAVIA_Constants.MESHLAYER.DOUBLE_LAYER_MESH) Then
                OutputBase.C1_FillTableCell(ctable, rw, 3, "Double", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If
        Else
            ' For fibre reinforcement, a bold heading row is added only when bars are also
            ' present. Both branches then print the same FibreMesh and NovoMesh quantities in
            ' kg/m³.
            If m_rd.PRISAVIA.bar_dia <> 0 Then
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, "Fibre reinforcement : ", OutputBase.Font_Bold, AlignHorzEnum.Near, 1, 1)
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, "Fibermesh 150", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 2, "Novomesh CMD", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Else
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, "Fibermesh 150", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.fibre_details.fibreMesh, "0.0 kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 2, "Novomesh CMD", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.fibre_details.novoMesh, "0.0 kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If


        End If

        ' The end anchorage and shear connector rows are left out for curVersion 2. The connector
        ' count is printed with the "0 " pattern, so 2 shows as "2 ".
        If (m_rd.PRISAVIA.curVersion <> 2) Then 'MelneNia9 then

            If (m_rd.PRISAVIA.stud_use) Then
                txt = "Yes"
            Else
                txt = "No"
            End If

            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Account for End Anchorage", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, txt, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 2, "Shear connectors per rib", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            If Not m_rd.PRISAVIA.stud_use Then
                OutputBase.C1_FillTableCell(ctable, rw, 3, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.PRISAVIA.stud_no, "0 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            End If

            ' The diameter row appears only for a non-zero connector count. It still prints N/A
            ' when end anchorage is not used.
            If m_rd.PRISAVIA.stud_no <> 0 Then
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, "Diameter of Shear Connectors", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                If Not m_rd.PRISAVIA.stud_use Then
                    OutputBase.C1_FillTableCell(ctable, rw, 1, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                Else
                    OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.stud_dia, "# mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                End If
            End If

        End If

        ' A screed depth of 0 gives a single "Screeds N/A" row. Otherwise depth and density share
        ' one row.
        If (m_rd.PRISAVIA.slab_hs = 0) Then
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Screeds", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            rw = rw + 1
            OutputBase.C1_FillTableCell(ctable, rw, 0, "Screed depth", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 1, Format(m_rd.PRISAVIA.slab_hs, "#0 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 2, "Screed density", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, rw, 3, Format(m_rd.PRISAVIA.slab_RhoS, "# kg/m³"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

    End Sub

    ''' <summary>
    ''' Checks the mesh cover against the topping depth and returns a message. Fibre slabs are
    ''' skipped, and in that case the limit and topping arguments keep whatever the caller passed
    ''' in.
    ''' </summary>
    Private Sub chkCover(ByRef failcvr As Boolean, ByRef txtcvr As String, ByRef topping_thk As Single, ByRef mesh_lmt1 As Single, ByRef mesh_lmt2 As Single, ByRef mesh_lmt3 As Single)
        ' The flag and message are cleared first, so fibre slabs and slabs that pass get no
        ' message.
        failcvr = False
        txtcvr = ""

        If (m_rd.PRISAVIA.slab_reinfType <> REINFORCEMENT_TYPE.rtFibre) Then
            ' Mesh type strings longer than four characters use cover limits of 3, 5 and 8 bar
            ' diameters. Shorter ones use 2, 3 and 4. Example: mesh_dia 8 with a short type gives
            ' limits of 16, 24 and 32 mm.
            If (Len(m_rd.PRISAVIA.mesh_type) > 4) Then
                mesh_lmt1 = 3 * m_rd.PRISAVIA.mesh_dia
                mesh_lmt2 = 5 * m_rd.PRISAVIA.mesh_dia
                mesh_lmt3 = 8 * m_rd.PRISAVIA.mesh_dia
            Else
                mesh_lmt1 = 2 * m_rd.PRISAVIA.mesh_dia
                mesh_lmt2 = 3 * m_rd.PRISAVIA.mesh_dia
                mesh_lmt3 = 4 * m_rd.PRISAVIA.mesh_dia
            End If

            ' Topping is the overall slab depth less the deck depth. Decks whose names start with
            ' one of the three listed four-character prefixes lose a further 15 mm.
            topping_thk = m_rd.PRISAVIA.slab_h - m_rd.PRISAVIA.deck_h
            If Left(m_rd.deckDetails.Name, 4) = "CF70" Or Left(m_rd.deckDetails.Name, 4) = "CF60" Or Left(m_rd.deckDetails.Name, 4) = "CF80" Then
                topping_thk = topping_thk - 15
            End If

            ' The checks go from strictest to mildest and only the first match sets the message.
            ' Example: slab 130, deck 60, no prefix deduction, so the topping is 70 and the limits
            ' are 16, 24 and 32. A cover of 56 is an error (more than 54), 50 triggers the nesting
            ' and lacing note (more than 46), 40 triggers the nesting note (more than 38), and 30
            ' gets no message.
            If (m_rd.PRISAVIA.mesh_cover < 25) Then
                failcvr = True
                txtcvr = "Error: Cover inadequate - should not be less than 25mm"
            ElseIf m_rd.PRISAVIA.mesh_cover > (topping_thk - mesh_lmt1) Then
                failcvr = True
                ' When the topping less the first limit is 25 mm or less, no cover between 25 mm
                ' and that value exists, so the message says the cover is too large instead of
                ' giving a range.
                If (topping_thk - mesh_lmt1 <= 25) Then
                    txtcvr = "Error: Cover to mesh reinforcement is too large for the thickness of topping"
                Else
                    ' The upper bound is joined with the default number-to-text conversion, so a
                    ' limit of 54 appears as "54mm".
                    txtcvr = "Error: Cover to mesh reinforcement should be between 25mm and " & topping_thk - mesh_lmt1 & "mm"
                End If
                ' The advice follows two line feeds, so it shows as a separate paragraph in the
                ' same table cell.
                txtcvr = txtcvr & vbLf & vbLf & "Either reduce the cover, increase the slab thickness or try a shallower profile."
            ElseIf m_rd.PRISAVIA.mesh_cover > (topping_thk - mesh_lmt2) Then
                txtcvr = "Note: Nesting of mesh reinforcement and use of lacing bars at laps may be required for the construction of the slab"
            ElseIf m_rd.PRISAVIA.mesh_cover > (topping_thk - mesh_lmt3) Then
                ' The mildest nesting note is not given when the project version is v_2.
                If (m_rd.curProject.version <> curVersion_index.v_2) Then
                    txtcvr = "Note: Nesting of mesh reinforcement may be required for the construction of the slab"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes a notes table, then a deck profile table and a composite table. Inertias held in
    ''' mm⁴/m are divided by 10,000 to print in cm⁴/m, because 1 cm⁴ is 10⁴ mm⁴. For example,
    ''' 1,234,567 prints as "123.457 cm4/m".
    ''' </summary>
    Private Sub PrintSectionProperties(Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        Dim rStart As Integer


        ctable = OutputBase.C1_FillTable(Doc, "Section Properties", OutputBase.Font_Caption2, 10, New String() {"100%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, " *** Note - 1: All values of inertia are expressed in steel units", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' Note 2 must match the inertia printed in the composite table below. Single-span decks
        ' use the long-term cracked inertia, and every other deck type uses the average inertia.
        If (m_rd.PRISAVIA.typeofdeck = PRISAVIA_Constants.TYPEOFDECKS.SINGLESPANDECK) Then
            OutputBase.C1_FillTableCell(ctable, 1, 0, " *** Note - 2: Cracked inertia is used for deflection calculations for the composite stage", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 1, 0, " *** Note - 2: Average inertia is used for deflection calculations for the composite stage", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 2, 0, " *** Note - 3: Cracked dynamic inertia is used for natural frequency calculations", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

        rStart = 0

        'deck profile table
        ctable = OutputBase.C1_FillTable(Doc, "Deck Profile", OutputBase.Font_Caption4, 30, New String() {"30%", "20%", "30%", "20%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Sagging Inertia, Iy", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.deck_Ix / 10000, "0.000 cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "Area of profile (Net), Ap ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 3, Format(m_rd.PRISAVIA.deck_ap, "# mm²/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Hogging Inertia, Iy ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.Ixh / 10000, "0.000 cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, "Effective area of profile ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.deck_ape, "#0.00 mm²/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


        Doc.RenderBlock(ctable) 'ctable

        'composite properties
        ctable = OutputBase.C1_FillTable(Doc, "Composite", OutputBase.Font_Caption4, 30, New String() {"30%", "20%", "30%", "20%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Inertia, Iy - Uncracked", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The composite inertias use the "#" pattern, so they are rounded to whole cm⁴/m, unlike
        ' the three decimals used for the deck profile.
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.slab_Ixu / 10000, "# cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "Inertia, Iy - Cracked", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 3, Format(m_rd.PRISAVIA.slab_Ixc / 10000, "# cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If m_rd.PRISAVIA.typeofdeck = PRISAVIA_Constants.TYPEOFDECKS.SINGLESPANDECK Then
            OutputBase.C1_FillTableCell(ctable, 1, 0, "Cracked inertia (long-term)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_Ix_Long / 10000, "# cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 1, 0, "Average inertia", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.slab_Ix_mean / 10000, "# cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 1, 2, "Cracked inertia (dynamic)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000, "# cm4/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


        ' BendingMeth 1 shows the m and k shear bond coefficients, with k to six decimals. Any
        ' other method shows the single tau value and leaves columns 2 and 3 empty.
        If m_rd.BendingMeth = 1 Then
            OutputBase.C1_FillTableCell(ctable, 2, 0, "Shear bond coefficients - Mr ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.deck_Mr, "#.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 2, "Kr", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.deck_Kr, "0.000000"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 2, 0, "Shear bond coefficients - Tau ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.deck_tauuRD, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Concrete volume ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.slab_vcd, "0.000 ") & " m³/m/m", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    'Print loading data
    Private Sub PrintLoadingData(Doc As C1.C1PrintDocument.C1PrintDocument)
        ' Writes the loading input. First come the line load notes, then a table of area loads,
        ' then perpendicular and parallel line load tables with shared footnotes, then fire data
        ' and partial safety factors. The line load arrays are filled through the PRISAVIA getters
        ' and read from index 1 up to the load count.
        Dim rw As Integer = 0

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        Dim LoadingType As String

        ' The arrays start as Nothing and are filled only when a getter is called. Each getter is
        ' called only when its load count is above zero, and only then are the arrays read.
        Dim LOAD() As Single = Nothing
        Dim LoadTypes() As String = Nothing
        Dim LdLength() As Single = Nothing
        Dim tf() As Single = Nothing
        Dim cLoc() As Single = Nothing
        Dim loadStart() As Single = Nothing
        Dim loadEnd() As Single = Nothing
        Dim tfs() As Single = Nothing
        Dim locs() As Single = Nothing
        Dim parLocs() As Single = Nothing
        Dim parTfs() As Single = Nothing


        ' S1 becomes " (Actions)" only for the new Eurocodes design code. It is added to this
        ' caption, to both line load captions and to the unequal span notes.
        If (m_rd.curProject.icode = PRISAVIA.modGLB.design_code.c_Eurocodes_new) Then S1 = " (Actions)" Else S1 = ""

        ctable = OutputBase.C1_FillTable(Doc, "Loads Acting on Slab " & S1, OutputBase.Font_Caption2, 30, New String() {"100%"})

        ' Perpendicular and parallel notes use rows 0 and 1. When both counts are zero, row 0
        ' holds the UDL-only note instead.
        If (m_rd.PRISAVIA.NUMALR <> 0) Then OutputBase.C1_FillTableCell(ctable, 0, 0, "*** Note: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALR) & " ) additional line load(s) perpendicular to deck span", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If (m_rd.PRISAVIA.NUMALL <> 0) Then OutputBase.C1_FillTableCell(ctable, 1, 0, "*** Note: Slab subjected to (" & Str(m_rd.PRISAVIA.NUMALL) & " ) additional line load(s) parallel to deck span", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If (m_rd.PRISAVIA.NUMALR = 0 And m_rd.PRISAVIA.NUMALL = 0) Then OutputBase.C1_FillTableCell(ctable, 0, 0, "*** Note: Slab subjected to uniformly distributed loads (UDL) ONLY", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

        '-------------------------------------------------------------------------
        'Summary table DEAD, LIVE, SUPER DEAD
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})

        ' The area load table starts at row 3, so rows 0 to 2 stay blank as spacing below the
        ' notes.
        OutputBase.C1_FillTableCell(ctable, 3, 0, "Imposed (occupancy)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.lLoad_ilo, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Partitions", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, Format(m_rd.PRISAVIA.lLoad_ilp, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 0, "Ceilings and services", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' For a v_2 ground floor the ceilings and services load is shown as N/A, whatever
        ' lLoad_scs holds. The fire table below applies the same condition.
        If m_rd.curProject.version = curVersion_index.v_2 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            OutputBase.C1_FillTableCell(ctable, 4, 1, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.lLoad_scs, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        OutputBase.C1_FillTableCell(ctable, 4, 2, "Finishes", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 3, Format(m_rd.PRISAVIA.lLoad_sfi, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 5, 0, "Self weight of concrete slab (wet)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 1, Format(m_rd.PRISAVIA.lLoad_dlcW, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 2, "Self weight of decking", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 3, Format(m_rd.PRISAVIA.deck_wt, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 6, 0, "Self weight of concrete slab (dry)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 6, 1, Format(m_rd.PRISAVIA.lLoad_dlc, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' A screed load of 0 prints "Screeds None" instead of a value.
        If (m_rd.PRISAVIA.lLoad_ssd <> 0) Then
            OutputBase.C1_FillTableCell(ctable, 6, 2, "Self weight of screeds", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 6, 3, Format(m_rd.PRISAVIA.lLoad_ssd, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 6, 2, "Screeds", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 6, 3, "None", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 7, 0, "Construction load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' Both branches print twice lLoad_ilc. Example: 0.75 prints as "1.50 kN/m²". Only spans
        ' over 3 m that are simply supported and unpropped also get the text saying where the load
        ' is applied.
        If (m_rd.PRISAVIA.span > 3 And m_rd.PRISAVIA.spanType = PRISAVIA.PRISAVIA_Constants.spantype.SS And m_rd.PRISAVIA.deck_Prop = 0) Then
            Dim CLmsg As String = "(applied over middle 3m length, 0.75kN/m² elsewhere)"
            OutputBase.C1_FillTableCell(ctable, 7, 1, Format(2 * m_rd.PRISAVIA.lLoad_ilc, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 7, 2, CLmsg, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 7, 1, Format(2 * m_rd.PRISAVIA.lLoad_ilc, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

        '---------------------------------------------------------------------------
        'Line loads perpendicular to deck span
        ctable = OutputBase.C1_FillTable(Doc, "Line Loads Perpendicular to Deck Span " & S1, OutputBase.Font_Caption2, 30, New String() {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})

        If (m_rd.PRISAVIA.NUMALR > 0) Then

            ' The getter fills load values, type codes, widths, finish thicknesses and locations
            ' for the perpendicular loads, indexed from 1.
            m_rd.PRISAVIA.getPerpendicularLoad(LOAD, LoadTypes, LdLength, tf, cLoc, tfs, locs)

            ' The note about the longer span appears only when a double span's two spans differ by
            ' more than 0.01. It is merged across all seven columns.
            If (m_rd.PRISAVIA.spanType = 2) And (Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01) Then
                OutputBase.C1_FillTableCell(ctable, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 7, 1)

            End If

            OutputBase.C1_FillTableCell(ctable, 1, 0, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 2, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 3, "tf (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 4, "Location (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 5, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 2, 0, "No", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, "Value (kN/m)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 2, "width (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 3, "(see Note 1)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 4, "(see Note 2)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 5, "Type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            rw = 2
            Dim LoadingType_b As String = ""

            ' Data rows start at row 3, under the two header rows. Width and location are passed
            ' as they are, while the load value and tf are formatted to one decimal.
            For Number As Integer = 1 To m_rd.PRISAVIA.NUMALR
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, Number, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 1, Format(LOAD(Number), "0.0"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 2, LdLength(Number), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 3, Format(tf(Number), "0.0"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 4, cLoc(Number), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

                ' LoadingType_b is declared outside the loop, so a type code other than D, S or L
                ' repeats the previous row's text, or is empty on the first row.
                Select Case LoadTypes(Number)
                    Case "D"
                        LoadingType_b = "Dead"
                    Case "S"
                        LoadingType_b = "Superdead"
                    Case "L"
                        LoadingType_b = "Live"
                End Select

                OutputBase.C1_FillTableCell(ctable, rw, 5, LoadingType_b, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Next
        Else
            OutputBase.C1_FillTableCell(ctable, 0, 0, "None", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        End If

        Doc.RenderBlock(ctable) 'ctable

        '-------------------------------------------------------------------------
        'Loads parallel to deck span
        ctable = OutputBase.C1_FillTable(Doc, "Line Loads Parallel to Deck Span " & S1, OutputBase.Font_Caption2, 30, New String() {"14%", "14%", "14%", "14%", "14%", "14%", "14%"})


        If (m_rd.PRISAVIA.NUMALL > 0) Then
            ' The parallel getter fills start and end positions instead of a single location. The
            ' last two arrays it fills are not printed here.
            m_rd.PRISAVIA.getParallelLoad(LOAD, LoadTypes, LdLength, tf, loadStart, loadEnd, Nothing, parLocs, parTfs)
            '---------------------------------------------------------------------------

            If (m_rd.PRISAVIA.spanType = 2) And (Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01) Then
                OutputBase.C1_FillTableCell(ctable, 0, 0, "Note: Additional loads assumed on longer span ONLY." & S1, OutputBase.Font_Regular, AlignHorzEnum.Near, 7, 1)
            End If

            OutputBase.C1_FillTableCell(ctable, 1, 0, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 2, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 3, "tf (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 4, "Load Start (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 5, "Load End (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 6, "Load", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 2, 0, "No", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 2, 1, "Value (kN/m)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 2, "width (mm)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 3, "(see Note 1)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 4, "(see Note 2)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 5, "(see Note 2)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 2, 6, "Type", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            LoadingType = ""

            rw = 2
            ' Parallel loads use seven columns: number, value, width, tf, start, end and type.
            ' Data rows again begin at row 3.
            For jj As Integer = 1 To m_rd.PRISAVIA.NUMALL
                rw = rw + 1
                OutputBase.C1_FillTableCell(ctable, rw, 0, jj, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 1, Format(LOAD(jj), "0.0"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 2, LdLength(jj), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 3, Format(tf(jj), "0.0"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 4, loadStart(jj), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                OutputBase.C1_FillTableCell(ctable, rw, 5, loadEnd(jj), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
                Select Case LoadTypes(jj)
                    Case "D"
                        LoadingType = "Dead"
                    Case "S"
                        LoadingType = "Superdead"
                    Case "L"
                        LoadingType = "Live"
                End Select
                OutputBase.C1_FillTableCell(ctable, rw, 6, LoadingType, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Next
        Else
            OutputBase.C1_FillTableCell(ctable, 0, 0, "None", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable
        ' The two footnotes are written straight to the document, under the tables, only when at
        ' least one line load of either kind exists.
        If (m_rd.PRISAVIA.NUMALL <> 0 Or m_rd.PRISAVIA.NUMALR <> 0) Then
            C1_Regular(Doc, " *** Note 1: tf, thickness of joint-free durable finishes at location of loading (see BS 5950 : Part 4 : cl. 6.7)", False, False)
            C1_Regular(Doc, " *** Note 2: All distance measurements from Left Hand Support ", False, False)
        End If

        '----------------------------------------------------------------------------
        'Fire data
        ctable = OutputBase.C1_FillTable(Doc, "Fire Data", OutputBase.Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})

        ' fire_EuroMeth 0, 1 and 2 become method names. Any other value leaves the design method
        ' cell empty.
        Dim DesignMethStr As String = ""
        If (m_rd.PRISAVIA.fire_EuroMeth = 0) Then
            DesignMethStr = "Mesh + Deck Method"
        ElseIf (m_rd.PRISAVIA.fire_EuroMeth = 1) Then
            DesignMethStr = "Bar Method"
        ElseIf (m_rd.PRISAVIA.fire_EuroMeth = 2) Then
            DesignMethStr = "Fibre + Deck (+Bar)"
        End If

        ' A v_2 ground floor shows only "Not required" in row 1, column 1, and row 0 stays blank.
        ' Other floors show the method, the fire period in minutes and the N/A non-permanent load
        ' row.
        If m_rd.curProject.version = curVersion_index.v_2 And m_rd.floorType = ReportCommonData.floor_type.ftGround Then
            OutputBase.C1_FillTableCell(ctable, 1, 1, "Not required", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 0, 0, "Design method", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 1, DesignMethStr, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 2, "Fire resistance period", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 3, Format(m_rd.PRISAVIA.fire_prd, "# mins"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 0, "Non-permanent imposed loads", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If


        Doc.RenderBlock(ctable) 'ctable

        '-------------------------------------------------------------------------------
        'Partial Safety Factors
        ctable = OutputBase.C1_FillTable(Doc, "Partial Safety Factors", OutputBase.Font_Caption2, 30, New String() {"30%", "20%", "30%", "20%"})

        ' The action and material headings each span two columns, so the factors below pair up as
        ' label and value in each half of the table.
        OutputBase.C1_FillTableCell(ctable, 0, 0, "Actions", OutputBase.Font_Bold, AlignHorzEnum.Near, 2, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "Materials", OutputBase.Font_Bold, AlignHorzEnum.Near, 2, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Permanent, gamma G", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.Europsf_gamma_G, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, "Structural steel - elastic, gamma M0", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.Europsf_gamma_M0, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Permanent - accidental, gamma GA", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, "N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, "Structural steel - buckling, gamma M1", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.Europsf_gamma_M1, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Variable, gamma Q", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.Europsf_gamma_Q, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, "Concrete, gamma C", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 3, Format(m_rd.PRISAVIA.Europsf_gamma_C, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 0, "Combination factor - Fire, psi 1", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.Europsf_psi1, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 2, "Reinforcement, gamma S", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 3, Format(m_rd.PRISAVIA.Europsf_gamma_S, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 5, 0, "Combination factor, psi 0", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 1, Format(m_rd.PRISAVIA.Europsf_psi0, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 2, "Combination factor, psi 2", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 5, 3, Format(m_rd.PRISAVIA.Europsf_psi2, "0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Warns when concentrated loads need transverse reinforcement. It fetches the line load data,
    ''' reads the -1 entries of the flag arrays returned by the getters, and lists the matching load
    ''' numbers as perpendicular, parallel and point loads, followed by the recommended
    ''' reinforcement area.
    ''' </summary>
    Private Sub CheckHighConcentratedLoad(Doc As C1.C1PrintDocument.C1PrintDocument)
        ' Returns before fetching any loads when the required transverse area is 0, so no warning
        ' table is written.
        If m_rd.PRISAVIA.bar_Area_transv_reinf_concentr_load = 0 Then Exit Sub

        Dim LOAD() As Single = Nothing
        Dim LoadTypes() As String = Nothing
        Dim LdLength() As Single = Nothing
        Dim cLoc() As Single = Nothing
        Dim tf() As Single = Nothing
        Dim loadStart() As Single = Nothing
        Dim loadEnd() As Single = Nothing

        ' These four arrays start empty rather than Nothing, so that the Skip, Take and Length
        ' calls below work when a getter is not called because its load count is zero.
        Dim tfs() As Single = New Single() {}
        Dim locs() As Single = New Single() {}
        Dim concParallelLoadsLocation() As Single = New Single() {}
        Dim concParallelLoadsTf() As Single = New Single() {}

        ' The perpendicular getter fills tfs and locs, and the parallel getter fills the last two
        ' arrays. Only those flag arrays are used below.
        If m_rd.PRISAVIA.NUMALR > 0 Then m_rd.PRISAVIA.getPerpendicularLoad(LOAD, LoadTypes, LdLength, cLoc, tf, tfs, locs)
        If m_rd.PRISAVIA.NUMALL > 0 Then m_rd.PRISAVIA.getParallelLoad(LOAD, LoadTypes, LdLength, cLoc, loadStart, loadEnd, Nothing, concParallelLoadsLocation, concParallelLoadsTf)

        '-------------------------------------------------------------------------------
        'High Concentrated Load
        Dim sw_P_D_perp = tfs.Skip(1).Take(tfs.Length).ToArray()
        ' Skip(1) drops element 0, because the flag arrays are read from index 1. Take with the
        ' full length then keeps everything that is left.
        Dim sw_P_L_perp = locs.Skip(1).Take(locs.Length).ToArray()
        ' The even positions are read with dead set to True and the odd positions with dead set to
        ' False. Example: {0, -1, -1, 0} gives [3] for the first call and [2] for the second, and
        ' the union below lists 3 then 2.
        Dim sw_P_D_par_dead = GetLoadIndexesAsOnReport(sw_P_D_perp, True)
        Dim sw_P_D_par_super = GetLoadIndexesAsOnReport(sw_P_D_perp, False)
        ' The first two entries per parallel load in the project, after index 0, belong to
        ' parallel line loads. Take stops at the end of the array if it is shorter.
        Dim sw_P_Q_par = concParallelLoadsLocation.Skip(1).Take(ProjectManager.Project.Loading.ParallelLoads.Count * 2).ToArray()
        Dim sw_P_L_par = concParallelLoadsTf.Skip(1).Take(ProjectManager.Project.Loading.ParallelLoads.Count * 2).ToArray()
        Dim sw_P_D_par_live = GetLoadIndexesAsOnReport(sw_P_Q_par, True)
        Dim sw_P_G_par_live = GetLoadIndexesAsOnReport(sw_P_Q_par, False)

        ' The entries after the parallel block are listed as point loads. Example: 2 parallel
        ' loads and a length of 8 skip 5 entries and take 3. If the count reaches past the end,
        ' the take count is zero or negative and the result is empty.
        Dim sw_P_D_par_new = concParallelLoadsLocation.Skip(ProjectManager.Project.Loading.ParallelLoads.Count * 2 + 1).Take(concParallelLoadsLocation.Length - ProjectManager.Project.Loading.ParallelLoads.Count * 2 - 1).ToArray()
        Dim sw_P_L_par_new = concParallelLoadsTf.Skip(ProjectManager.Project.Loading.ParallelLoads.Count * 2 + 1).Take(concParallelLoadsTf.Length - ProjectManager.Project.Loading.ParallelLoads.Count * 2 - 1).ToArray()
        Dim sw_P_D_par_new_dead = GetLoadIndexesAsOnReport(sw_P_D_par_new, True)
        Dim sw_P_D_par_new_super = GetLoadIndexesAsOnReport(sw_P_D_par_new, False)

        ' Union removes numbers that appear in both lists and keeps the order of first appearance.
        Dim sw_P_D_mess As List(Of Integer) = (sw_P_D_par_dead.Union(sw_P_D_par_super)).ToList
        Dim sw_P_Q_mess As List(Of Integer) = (sw_P_D_par_new_dead.Union(sw_P_D_par_new_super)).ToList
        Dim sw_P_L_mess As List(Of Integer) = (sw_P_D_par_live.Union(sw_P_G_par_live)).ToList

        Dim ctable As C1.C1PrintDocument.RenderTable = OutputBase.C1_FillTable(Doc, "WARNING: High Concentrated Loads", OutputBase.Font_Caption2, 30, New String() {"100%"})
        OutputBase.C1_FillTableCell(ctable, 0, 0, "The requirements of EN1994-1-1 clause 9.4.3 (5) are exceeded for the following loads:",
                                    OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' ii counts the rows after the intro in row 0. Each non-empty list takes the next row, and
        ' the recommendation always goes last. Example: with perpendicular and point loads but no
        ' parallel ones, the lists use rows 1 and 2 and the recommendation row 3.
        Dim ii As Integer = 0

        If sw_P_D_mess.Count > 0 Then
            ii = ii + 1
            Dim strResult As String = String.Join(",", sw_P_D_mess.ToArray())
            OutputBase.C1_FillTableCell(ctable, ii, 0, "Perpendicular loads: " & strResult, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        If sw_P_L_mess.Count > 0 Then
            ii = ii + 1
            Dim strResult As String = String.Join(",", sw_P_L_mess.ToArray())
            OutputBase.C1_FillTableCell(ctable, ii, 0, "Parallel loads: " & strResult, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        If sw_P_Q_mess.Count > 0 Then
            ii = ii + 1
            Dim strResult As String = String.Join(",", sw_P_Q_mess.ToArray())
            OutputBase.C1_FillTableCell(ctable, ii, 0, "Point loads: " & strResult, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        ii = ii + 1
        ' The required area is printed with two decimals, for example 141.5 as "141.50 mm²".
        OutputBase.C1_FillTableCell(ctable, ii, 0, String.Format("Recommended minimum transverse reinforcement is {0:0.00} mm².", m_rd.PRISAVIA.bar_Area_transv_reinf_concentr_load),
                                    OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable)

    End Sub
    ''' <summary>
    ''' Scans the flag array like GetLoadIndexesAsOnReport but turns positions into pair numbers.
    ''' Odd positions use the ceiling of index / 2, so 1 gives 1 and 3 gives 2. Even positions use
    ''' Math.Round of index / 2, which is already whole, so 0 gives 0, 2 gives 1 and 4 gives 2.
    ''' Nothing gives an empty list.
    ''' </summary>
    Private Function GetLoadIndexesAsOnGUI(flags() As Single, dead As Boolean) As List(Of Integer)
        Dim result As New List(Of Integer)

        If IsNothing(flags) Then Return result

        Dim i As Integer = 0
        If (dead = False) Then
            i = 1
        End If


        ' dead selects the even positions (start 0) or the odd positions (start 1). Step 2 then
        ' stays on that parity.
        For index = i To flags.Length - 1 Step 2
            If (flags(index) = -1) Then
                If dead = False Then
                    result.Add(Math.Ceiling(index / 2))
                End If
                If dead = True Then
                    result.Add(Math.Round(index / 2))
                End If
            End If
        Next

        Return result

    End Function
    ''' <summary>
    ''' Returns the 1-based position of each -1 flag on the chosen parity: even positions when dead
    ''' is True, odd positions when it is False. Nothing or an empty array gives an empty list.
    ''' Example: a -1 at index 4 is reported as 5.
    ''' </summary>
    Private Function GetLoadIndexesAsOnReport(flags() As Single, dead As Boolean) As List(Of Integer)

        Dim result As New List(Of Integer)

        If IsNothing(flags) Then Return result

        Dim i As Integer = 0
        If (dead = False) Then
            i = 1
        End If


        For index = i To flags.Length - 1 Step 2
            If (flags(index) = -1) Then
                result.Add(index + 1)
            End If
        Next

        Return result

    End Function
    ''' <summary>
    ''' The construction stage sections follow this order: loads, effective span, shear, bending,
    ''' combined effects and deflection.
    ''' </summary>
    Private Sub Eurocodes_ConStage_melneNia(Doc As C1.C1PrintDocument.C1PrintDocument)

        OutputBase.C1_Caption1(Doc, "Construction Stage")

        csPrntLoadingsData(Doc)
        csPrntEffectiveSpanData(Doc)
        csPrntShearResistanceCheck(Doc)
        csPrntBendingCheck(Doc)
        csPrntCombinedEffectsCheck(Doc)
        csPrntDeflectionCheck(Doc)

    End Sub

    ''' <summary>
    ''' Writes the construction stage loads at SLS and at ULS. It also sets nospans, the number of
    ''' deck spans after propping. Example: one prop on a double span gives (1 + 1) × 2 = 4. Later
    ''' methods recompute it the same way.
    ''' </summary>
    Private Sub csPrntLoadingsData(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        Dim effectiveDeckPropSpan = m_rd.PRISAVIA.span / (m_rd.PRISAVIA.deck_Prop + 1)
        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType

        Dim tRow As Integer = 7
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then
            tRow = 8
        End If

        tRow = 8

        ' This overload fills the RenderTable passed in, with no caption, instead of returning a
        ' new table.
        OutputBase.C1_FillTable(Doc, ctable, tRow, New String() {"40%", "30%", "30%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Loadings", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, "@ SLS (kN/m²)", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "@ ULS (kN/m²)", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Self weight of decking", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.lLoad_dld, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 2, Format(m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_dld, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 0, "Self weight of concrete slab (wet)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The wet slab row leaves out the ponding allowance, which has its own row when non-zero,
        ' so the total counts ponding only once. Example: dlcW 2.80 and dlcp 0.30 print 2.50 here
        ' and 0.30 in row 4.
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp), "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Reinforcement", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.lLoad_reinft, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, Format(m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_reinft, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' txtRw is advanced before each use, so the total goes in row 5, the construction live
        ' load in row 6 and the patch load in row 7. Row 4 stays blank when there is no ponding.
        Dim txtRw As Integer = 4
        If m_rd.PRISAVIA.lLoad_dlcp <> 0 Then
            OutputBase.C1_FillTableCell(ctable, 4, 0, "Additional slab weight due to ponding ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 4, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_dlcp, "#0.00 "), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        Dim txtTot_sls As Single = (m_rd.PRISAVIA.lLoad_dld + (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp) + m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.lLoad_dlcp)
        ' The ULS total applies gamma_G to the decking and reinforcement and gamma_Q to the wet
        ' concrete and ponding, as the rows above do. Example: gamma_G 1.35, gamma_Q 1.5, decking
        ' 0.10, wet slab 2.80, no ponding and reinforcement 0.05 give 0.135 + 4.2 + 0.0675 = 4.40.
        Dim txtTot_uls As Single = (m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.Europsf_gamma_Q * (m_rd.PRISAVIA.lLoad_dlcW - m_rd.PRISAVIA.lLoad_dlcp) + m_rd.PRISAVIA.Europsf_gamma_G * m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_dlcp)

        txtRw = txtRw + 1
        OutputBase.C1_FillTableCell(ctable, txtRw, 0, "Total weight of slab ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 1, Format(txtTot_sls, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 2, Format(txtTot_uls, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        txtRw = txtRw + 1
        OutputBase.C1_FillTableCell(ctable, txtRw, 0, "Construction live load ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_ilc, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        txtRw = txtRw + 1
        ' The live load and the patch row both show lLoad_ilc, with the same gamma_Q factor at
        ' ULS.
        OutputBase.C1_FillTableCell(ctable, txtRw, 0, "Construction live load patch ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 1, Format(m_rd.PRISAVIA.lLoad_ilc, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, txtRw, 2, Format(m_rd.PRISAVIA.Europsf_gamma_Q * m_rd.PRISAVIA.lLoad_ilc, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes the two candidate effective spans and the governing Le. Le is the stored deck_leff,
    ''' not a minimum worked out here.
    ''' </summary>
    Private Sub csPrntEffectiveSpanData(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        '-------------------------------------------------------------------------------
        'Effective Span 
        ctable = OutputBase.C1_FillTable(Doc, "Effective Span of Deck", OutputBase.Font_Caption2, 6, New String() {"40%", "60%"})
        ' The critical span note is written to the document straight away, so it appears above the
        ' table. The tolerance here is 0.01 or more, while other sections use more than 0.01.
        If m_rd.PRISAVIA.spanType = PRISAVIA_Constants.spantype.dS AndAlso Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) >= 0.01 Then
            C1_Regular(Doc, "Note: Critical span is longer span", False, False)
        End If

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Effective span Le, is the smaller of ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 0, "  1) c/c of supports ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, "= " & Format(m_rd.PRISAVIA.span, "#0.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' typeofdeck 0 adds the bearing width, converted from mm to m. Other deck types add the
        ' deck depth. Example: a clear span of 3.20 m and a bearing of 100 mm give 3.30 m.
        If (m_rd.PRISAVIA.typeofdeck = 0) Then
            OutputBase.C1_FillTableCell(ctable, 2, 0, "  2) clear span + bearing width ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & " + " & m_rd.PRISAVIA.deck_bearingW & " / 1000", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_bearingW / 1000, "#.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 2, 0, "  2) clear span + deck depth ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan, "#0.00 ") & "  +  " & Format(m_rd.PRISAVIA.deck_h, "#.0 ") & "/ 1000 ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 3, 1, "= " & Format(m_rd.PRISAVIA.deck_clearSpan + m_rd.PRISAVIA.deck_h / 1000, "#.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 4, 0, "  Therefore Le ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, "= " & Format(m_rd.PRISAVIA.deck_leff, "#0.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes web shear and web crushing, each with its unity factor and a coloured PASS or FAIL.
    ''' Continuous decking (nospans &gt; 1) shows the overall maximum shear and the maximum
    ''' reaction. A single span shows cs_Va for both.
    ''' </summary>
    Private Sub csPrntShearResistanceCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Shear Resistance Check (BS EN 1993-1-3 Clause 6.1.5 and 6.1.7.3)", False)
        ' The five columns hold the label, the value, the "Unity Factor" label, the factor and the
        ' status, which is aligned right.
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "20%", "10%", "20%"})

        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType
        Dim j As Integer = 0
        If (nospans > 1) Then
            OutputBase.C1_FillTableCell(ctable, j, 0, "Applied shear", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_VaMMaxOverallShear, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            j = j + 1
        Else
            OutputBase.C1_FillTableCell(ctable, j, 0, "Applied shear", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_Va, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            j = j + 1
        End If

        OutputBase.C1_FillTableCell(ctable, j, 0, "Web shear resistance, Pv ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_Vr, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 2, "Unity Factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 3, Format(m_rd.PRISAVIA.ufs_bb, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        ' The factors are the stored ufs values. The table does not recompute them from the values
        ' it prints.
        If m_rd.PRISAVIA.ufs_bb > 1 Then
            OutputBase.C1_FillTableCell(ctable, j, 4, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, j, 4, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 1, 1)
        End If

        j = j + 1
        If (nospans > 1) Then
            OutputBase.C1_FillTableCell(ctable, j, 0, "Applied reaction", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_VaWMaxReac, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            j = j + 1
        Else
            OutputBase.C1_FillTableCell(ctable, j, 0, "Applied reaction", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_Va, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            j = j + 1
        End If


        OutputBase.C1_FillTableCell(ctable, j, 0, "Web crushing resistance, Pw ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 1, Format(m_rd.PRISAVIA.cs_Pw, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 2, "Unity Factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, j, 3, Format(m_rd.PRISAVIA.ufs_cc, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If (m_rd.PRISAVIA.ufs_cc > 1) Then
            OutputBase.C1_FillTableCell(ctable, j, 4, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, j, 4, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 1, 1)
        End If
        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes the sagging check every time, and the hogging check only for continuous decking. When
    ''' continuous decking has moment redistribution (cs_pdist non-zero), a note goes out first.
    ''' </summary>
    Private Sub csPrntBendingCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Bending Resistance Check (BS EN 1993-1-3 Clause 6.1.4.1)", False)
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 3, New String() {"30%", "20%", "20%", "10%", "20%"})

        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType

        If (nospans <> 1 AndAlso m_rd.PRISAVIA.cs_pdist <> 0) Then
            C1_Regular(Doc, "*** Note: Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance.", False, False)
        End If

        C1_Caption2(Doc, "Sagging", False)

        ' For unequal double spans, row 0 gives the position of the maximum sagging moment in the
        ' longer span. Otherwise row 0 stays blank.
        If m_rd.PRISAVIA.spanType = 2 And (Math.Abs(m_rd.PRISAVIA.span1 - m_rd.PRISAVIA.span2) > 0.01) Then
            OutputBase.C1_FillTableCell(ctable, 0, 0, "Max applied moment is at " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00") & " m from support in longer span", OutputBase.Font_Regular, AlignHorzEnum.Near, 5, 1)
        End If
        OutputBase.C1_FillTableCell(ctable, 1, 0, "Max applied moment ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.cs_Map, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 0, "Moment resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.cs_MrP, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, "Unity Factor", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 3, Format(m_rd.PRISAVIA.ufs_aaP, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If m_rd.PRISAVIA.ufs_aaP > 1 Then
            OutputBase.C1_FillTableCell(ctable, 2, 4, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 1, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 2, 4, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 1, 1)
        End If
        Doc.RenderBlock(ctable) 'ctable

        ' Hogging is only checked when there are internal supports, which is the case when nospans
        ' is above 1.
        If (nospans > 1) Then
            C1_Caption2(Doc, "Hogging", False)
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 2, New String() {"30%", "20%", "20%", "10%", "20%"})

            OutputBase.C1_FillTableCell(ctable, 0, 0, "Applied moment ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.cs_ManW, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 0, "Moment resistance", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.cs_MrN, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 2, "Unity Factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 3, Format(m_rd.PRISAVIA.ufs_aaN, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            If m_rd.PRISAVIA.ufs_aaN > 1 Then
                ' Hogging uses "Failed " as its failure word, unlike "FAIL" in the sagging row.
                OutputBase.C1_FillTableCell(ctable, 1, 4, "Failed ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 1, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 1, 4, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 1, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

    End Sub
    ''' <summary>
    ''' Writes the bending and web crushing check, the bending and shear check when shear is not
    ''' low, an uplift line for unequal double spans, and the support interaction check at SLS for
    ''' continuous decking.
    ''' </summary>
    Private Sub csPrntCombinedEffectsCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Combined Effects", False)

        OutputBase.C1_Caption3Left(Doc, "Bending and Web Crushing (BS EN 1993-1-3 Clause 6.1.11)")
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})

        nospans = (m_rd.PRISAVIA.deck_Prop + 1) * m_rd.PRISAVIA.spanType

        If (nospans <> 1 AndAlso m_rd.PRISAVIA.cs_pdist <> 0) Then
            C1_Regular(Doc, "*** Note: Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance.", False, False)
        End If


        OutputBase.C1_FillTableCell(ctable, 0, 0, "Design unity factor is the worst case of", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
        ' The formula text is rebuilt from the inputs, but the result printed is the stored
        ' ufs_ee1. Example: (10/20 + 3/6) / 1.25 = 0.80.
        Dim str1 As String = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / 1.25 = {4:#0.00}", m_rd.PRISAVIA.cs_VaW, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManW, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_ee1)
        OutputBase.C1_FillTableCell(ctable, 1, 0, "1. Maximum hogging: " & vbCrLf & str1, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

        Dim str2 As String = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / 1.25  = {4:#0.00}", m_rd.PRISAVIA.cs_VaWMaxReac, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManWMaxReac, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_ee2)
        OutputBase.C1_FillTableCell(ctable, 2, 0, "2. Maximum reaction: " & vbCrLf & str2, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Design unity factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The design factor is the worse of the maximum hogging case and the maximum reaction
        ' case.
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2), "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If (Math.Max(m_rd.PRISAVIA.ufs_ee1, m_rd.PRISAVIA.ufs_ee2) > 1) Then
            OutputBase.C1_FillTableCell(ctable, 3, 2, "Failed ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        End If
        Doc.RenderBlock(ctable) 'ctable

        OutputBase.C1_Caption3Left(Doc, "Bending and Shear (BS EN 1993-1-3 Clause 6.1.10)")
        ' A stored ufs_dd of 0 means low shear, and the whole interaction table is left out.
        If (m_rd.PRISAVIA.ufs_dd = 0) Then
            C1_Regular(Doc, "*** Note: Low shear - This check is not required", False, False)
        Else
            If (nospans <> 1 AndAlso m_rd.PRISAVIA.cs_pdist <> 0) Then
                C1_Regular(Doc, "***Note:  Redistribution of hogging moment is applied, based on equilibrium of the continuous decking as the sagging moment does not exceed design resistance", False, False)
            End If

            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})
            OutputBase.C1_FillTableCell(ctable, 0, 0, "Design unity factor is the worst case of", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)

            ' The text shows M/MrN + (1 − MfRd/MplRd) × (2V/Vr − 1). Example: 3/6 + (1 − 2/4) × (2
            ' × 5/10 − 1) = 0.50. The printed result is the stored ufs_dd1.
            str1 = String.Format("{0:#0.00} / {1:#0.00} + (1-{2:#0.00} / {3:#0.00})*((2*{4:#0.00}/{5:#0.00})-1) = {6:#0.00}", m_rd.PRISAVIA.cs_ManW, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.deck_MfRd, m_rd.PRISAVIA.deck_MplRd, m_rd.PRISAVIA.CS_VaMW, m_rd.PRISAVIA.cs_Vr, m_rd.PRISAVIA.ufs_dd1)
            OutputBase.C1_FillTableCell(ctable, 1, 0, "1. Maximum hogging: " & vbCrLf & str1, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            Dim str3 As String = String.Format("{0:#0.00} / {1:#0.00} + (1-{2:#0.00} / {3:#0.00})*((2*{4:#0.00}/{5:#0.00})-1) = {6:#0.00}", m_rd.PRISAVIA.cs_ManWMaxIntermShear, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.deck_MfRd, m_rd.PRISAVIA.deck_MplRd, m_rd.PRISAVIA.cs_VAMWMaxIntermShear, m_rd.PRISAVIA.cs_Vr, m_rd.PRISAVIA.ufs_dd2)
            OutputBase.C1_FillTableCell(ctable, 2, 0, "2. Maximum shear: " & vbCrLf & str3, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 0, "Design unity factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_dd1, m_rd.PRISAVIA.ufs_dd2), "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            If (Math.Max(m_rd.PRISAVIA.ufs_dd1, m_rd.PRISAVIA.ufs_dd2) > 1) Then
                OutputBase.C1_FillTableCell(ctable, 3, 2, "Failed ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

        ' The uplift section uses an exact inequality of span1 and span2, not the 0.01 tolerance
        ' used elsewhere. Only a negative reaction is printed as uplift, and otherwise the cell
        ' reads "None ".
        If (m_rd.PRISAVIA.spanType = 2 AndAlso m_rd.PRISAVIA.span1 <> m_rd.PRISAVIA.span2) Then

            OutputBase.C1_Caption3Left(Doc, "Uplift")
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"30%", "70%"})
            OutputBase.C1_FillTableCell(ctable, 0, 0, "2. Uplift force ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            If (m_rd.PRISAVIA.cs_RcUP < 0) Then
                OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.cs_RcUP, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 0, 1, "None ", OutputBase.Font_Regular, Color.Black, AlignHorzEnum.Near, 1, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

        OutputBase.C1_Caption3Left(Doc, "Support Interaction Check at Serviceability Limit State (BS EN 1993-1-3 Clause 7.2)")

        ' The SLS check divides by 0.9 × 1.25 = 1.125. Example: (8/20 + 2/6) / 1.125 ≈ 0.65. The
        ' printed factors are the stored ufs_i21 and ufs_i2, and ufs_i2 also feeds the
        ' serviceability row of the summary.
        If (nospans <> 1) Then
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})

            OutputBase.C1_FillTableCell(ctable, 0, 0, "Design unity factor is the worst case of", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)

            str1 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / (0.9 * 1.25) = {4:#0.00}",
                                 m_rd.PRISAVIA.cs_VaSLSMaxHog, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManSLS, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_i21)
            str2 = String.Format("({0:#0.00} / {1:#0.00} + {2:#0.00} / {3:#0.00}) / (0.9 * 1.25)  = {4:#0.00}",
                                 m_rd.PRISAVIA.cs_VaSLS, m_rd.PRISAVIA.cs_Pw, m_rd.PRISAVIA.cs_ManSLSMaxReact, m_rd.PRISAVIA.cs_MrN, m_rd.PRISAVIA.ufs_i2)

            OutputBase.C1_FillTableCell(ctable, 1, 0, "1. Maximum hogging: " & vbCrLf & str1, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 0, "2. Maximum reaction: " & vbCrLf & str2, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 0, "Design unity factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 1, Format(Math.Max(m_rd.PRISAVIA.ufs_i21, m_rd.PRISAVIA.ufs_i2), "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            If (Math.Max(m_rd.PRISAVIA.ufs_i21, m_rd.PRISAVIA.ufs_i2) > 1) Then
                OutputBase.C1_FillTableCell(ctable, 3, 2, "Failed ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

    End Sub
    ''' <summary>
    ''' Lists the three limits on the allowable deflection, then compares the self-weight deflection
    ''' with the non-ponding limit and, if needed, with the limit including ponding. Example: Le 3.0
    ''' m and ratio 180 give 16.67 mm, and a 130 mm slab gives 13.00 mm for the third limit.
    ''' </summary>
    Private Sub csPrntDeflectionCheck(Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        OutputBase.C1_Caption2(Doc, "Deflection", False)

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"50%", "50%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Allowable deflection is the lesser of", OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 0, "1) Effective span / deflection limit without ponding ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdLnP, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "2) Deflection limit without ponding, absolute maximum value ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.lLoad_cdLAnP, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "3) Slab depth / 10 ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.slab_h / 10, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Doc.RenderBlock(ctable) 'ctable

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 2, New String() {"30%", "20%", "50%"})

        ' The position text is shown only when the two double spans are not exactly equal. It uses
        ' the same cs_xmP as the bending check.
        If m_rd.PRISAVIA.spanType = 2 AndAlso m_rd.PRISAVIA.span1 <> m_rd.PRISAVIA.span2 Then
            OutputBase.C1_FillTableCell(ctable, 0, 0, "Max deflection is at " & Format(m_rd.PRISAVIA.cs_xmP, "#0.00 m") & " from support in longer span.", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
        End If

        Dim txtM As String
        ' The comparison is strict, so a deflection equal to the limit prints " > " and "CONSIDER
        ' PONDING", which matches the ponding table condition below.
        If (m_rd.PRISAVIA.cs_def1 < m_rd.PRISAVIA.lLoad_cdLnPcrit) Then
            txtM = " <= "
        Else
            txtM = " > "
        End If

        OutputBase.C1_FillTableCell(ctable, 1, 0, String.Format("Max self weight deflection = {0:#0.00}mm {1} {2:#0.00}mm", m_rd.PRISAVIA.cs_def1, txtM, m_rd.PRISAVIA.lLoad_cdLnPcrit), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)

        If (m_rd.PRISAVIA.cs_def1 < m_rd.PRISAVIA.lLoad_cdLnPcrit) Then
            OutputBase.C1_FillTableCell(ctable, 1, 2, "SATISFACTORY", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 1, 2, "CONSIDER PONDING", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

        ' The ponding table is added whenever the self-weight deflection is at or above the
        ' non-ponding limit.
        If (m_rd.PRISAVIA.cs_def1 >= m_rd.PRISAVIA.lLoad_cdLnPcrit) Then
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"50%", "20%", "30%"})

            Dim txtM1 As String
            ' This comparison is also strict, so a ponded deflection equal to its limit is
            ' UNSATISFACTORY.
            If (m_rd.PRISAVIA.cs_def < m_rd.PRISAVIA.lLoad_cdLPcrit) Then
                txtM1 = "<"
            Else
                txtM1 = ">"
            End If

            OutputBase.C1_FillTableCell(ctable, 0, 0, "Allowable deflection including ponding is the lesser of", OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 0, "1) Effective span / construction stage deflection limit ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_leff * 1000 / m_rd.PRISAVIA.lLoad_cdL, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 2, 0, "2) Construction stage deflection limit, absolute maximum value ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.lLoad_cdLA, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 0, String.Format("Max self weight deflection = {0:#0.00}mm {1} {2:#0.00}mm", m_rd.PRISAVIA.cs_def, txtM1, m_rd.PRISAVIA.lLoad_cdLPcrit), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)

            If (m_rd.PRISAVIA.cs_def < m_rd.PRISAVIA.lLoad_cdLPcrit) Then
                OutputBase.C1_FillTableCell(ctable, 3, 2, "SATISFACTORY", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 3, 2, "UNSATISFACTORY", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
            End If

            Doc.RenderBlock(ctable) 'ctable
        End If

    End Sub

    ''' <summary>
    ''' The normal stage sections follow this order: span, loads, shear, bending, fire, deflection
    ''' and dynamic sensitivity.
    ''' </summary>
    Private Sub Eurocodes_NorStage_melneNia(Doc As C1.C1PrintDocument.C1PrintDocument)
        ' The normal Stage output of the Composite Decking melnenia
        OutputBase.C1_Caption1(Doc, "Normal Stage")

        nsPrntSpanData(Doc) 'Print span data

        nsPrntLoadingsData(Doc) 'Printing Loadings data

        nsPrntShearResistanceCheck(Doc) ' printing Shear Resistance Check

        nsPrntBendingResistanceCheck(Doc) '  printing Bending Resistance Check

        nsPrntFireResistanceCheck(Doc) ' printing Fire Resistance

        nsPrntDeflectionCheck(Doc) ' Printing Deflection

        nsDynamicSensitivityCheck(Doc) 'the Dynamic Sensitivity

    End Sub

    ''' <summary>
    ''' Shows only the stored composite effective span, which the deflection check below divides by
    ''' its ratios.
    ''' </summary>
    Private Sub nsPrntSpanData(Doc As C1.C1PrintDocument.C1PrintDocument)
        'printing span data
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        C1_Caption2(Doc, "Span", False)
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"30%", "70%"})
        OutputBase.C1_FillTableCell(ctable, 0, 0, "The effective composite span is ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.slab_Leff, "#0.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Groups the normal stage loads into dead (with dry concrete weight), imposed and
    ''' superimposed. The ULS column multiplies each group by gamma_G or gamma_Q. Example: dead 2.0,
    ''' imposed 3.0, superimposed 1.0, gamma_G 1.35 and gamma_Q 1.5 give an SLS total of 6.00 and a
    ''' ULS total of 2.7 + 4.5 + 1.35 = 8.55.
    ''' </summary>
    Private Sub nsPrntLoadingsData(Doc As C1.C1PrintDocument.C1PrintDocument)
        'Printing Loadings data
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)


        OutputBase.C1_FillTable(Doc, ctable, 6, New String() {"40%", "30%", "30%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Loadings", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, "@ SLS (kN/m²)", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 2, "@ ULS (kN/m²)", OutputBase.Font_Caption2, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Dead (Profile, concrete, reinforcement) ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 2, Format((m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Imposed ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 2, Format((m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) * m_rd.PRISAVIA.Europsf_gamma_Q, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 0, "Superimp (Ceiling, services, screed, finishes) ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 2, Format((m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 0, "Total ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp + m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft + m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 2, Format((m_rd.PRISAVIA.lLoad_ilo + m_rd.PRISAVIA.lLoad_ilp) * m_rd.PRISAVIA.Europsf_gamma_Q + (m_rd.PRISAVIA.lLoad_dld + m_rd.PRISAVIA.lLoad_dlcD + m_rd.PRISAVIA.lLoad_reinft) * m_rd.PRISAVIA.Europsf_gamma_G + (m_rd.PRISAVIA.lLoad_scs + m_rd.PRISAVIA.lLoad_sfi + m_rd.PRISAVIA.lLoad_ssd) * m_rd.PRISAVIA.Europsf_gamma_G, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 5, 0, "All line and point described above in 'Loading Details' are applied at the Normal stage", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes shear bond (only for the partial shear connection method), vertical shear, then
    ''' punching shear. For 225 mm decks the effective depth is the slab depth less 105 mm, so a 300
    ''' mm slab gives 195.
    ''' </summary>
    Private Sub nsPrntShearResistanceCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        C1_Caption2(Doc, "Shear Resistance Check", False)

        Dim deck_dp As Single
        deck_dp = m_rd.PRISAVIA.VertShear_dp
        If (m_rd.PRISAVIA.deck_h = 225) Then deck_dp = (m_rd.PRISAVIA.slab_h - 105)

        Dim shearRow As Integer

        If (m_rd.PRISAVIA.deck_LongShearMeth = PRISAVIA_Constants.LONGSHEARMETHOD.PARTIAL_SHEAR_CONNECTION) Then
            'shear bond table
            C1_Caption2(Doc, "Shear Bond (BS EN 1994-1-1 Clause 9.7.3)", False)

            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})
            OutputBase.C1_FillTableCell(ctable, 0, 0, "Shear span ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.ns_Lv, "#0.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 0, "Applied bond shear ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.ns_Vas, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            ' The bond resistance text shows the formula with its inputs. 225 mm decks substitute
            ' the effective profile area deck_ape for deck_ap, and the printed result is the
            ' stored ns_VS in both cases.
            Dim str2 As String = String.Format("(1000 * {0:#0.00}/{1:#0.00}) * [{2:#0.00} * {3:#0.00}/(1000 * [{4:#0.00} * 1000]) + {5:#0.00}] / 1000 + {6:#0.00})/1000 = {7:#0.00} kN/m",
                                               deck_dp, m_rd.PRISAVIA.Europsf_gamma_VS, m_rd.PRISAVIA.deck_Mr, m_rd.PRISAVIA.deck_ap, m_rd.PRISAVIA.ns_Lv, m_rd.PRISAVIA.deck_Kr, m_rd.PRISAVIA.NS_P_pbRd, m_rd.PRISAVIA.ns_VS)
            If (m_rd.PRISAVIA.deck_h = 225) Then
                str2 = String.Format("(1000 * {0:#0.00}/{1:#0.00}) * [{2:#0.00} * {3:#0.00}/(1000 * [{4:#0.00} * 1000]) + {5:#0.00}] / 1000 + {6:#0.00})/1000 = {7:#0.00} kN/m",
                                     deck_dp, m_rd.PRISAVIA.Europsf_gamma_VS, m_rd.PRISAVIA.deck_Mr, m_rd.PRISAVIA.deck_ape, m_rd.PRISAVIA.ns_Lv, m_rd.PRISAVIA.deck_Kr, m_rd.PRISAVIA.NS_P_pbRd, m_rd.PRISAVIA.ns_VS)
            End If
            ' A NaN resistance or unity factor prints "N/A". A NaN factor also leaves the status
            ' cell empty instead of showing PASS or FAIL.
            If (Not Single.IsNaN(m_rd.PRISAVIA.ns_VS)) Then
                OutputBase.C1_FillTableCell(ctable, 2, 0, "Bond resistance = " & str2, OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 2, 0, "Bond resistance = N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
            End If

            Dim txtC As String
            ' A factor of exactly 1 prints " < 1" and PASS, because the test is less than or
            ' equal.
            If Not Single.IsNaN(m_rd.PRISAVIA.ufs_gg) AndAlso m_rd.PRISAVIA.ufs_gg <= 1 Then txtC = " < 1" Else txtC = " > 1"
            If Not Single.IsNaN(m_rd.PRISAVIA.ufs_gg) Then
                OutputBase.C1_FillTableCell(ctable, 3, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & txtC, m_rd.PRISAVIA.ns_Vas, m_rd.PRISAVIA.ns_VS, m_rd.PRISAVIA.ufs_gg), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 3, 0, "Unity Factor = N/A", OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)
            End If

            If Single.IsNaN(m_rd.PRISAVIA.ufs_gg) Then
                OutputBase.C1_FillTableCell(ctable, 3, 2, "", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Near, 1, 1)
            ElseIf m_rd.PRISAVIA.ufs_gg <= 1 Then
                OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
            Else
                OutputBase.C1_FillTableCell(ctable, 3, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

        '--------------
        'vertical shear
        '--------------
        If (m_rd.PRISAVIA.VertShear_DutchModel) Then
            C1_Caption2(Doc, "Vertical Shear (Proprietary Method)", False)
        Else
            C1_Caption2(Doc, "Vertical Shear (BS EN 1992-1-1 Clause 6.2.2)", False)
        End If

        ' The proprietary model needs seven rows (troughs, ribs, decking, total and the result)
        ' and the standard model four. shearRow below must match this, at 6 or 3.
        If (m_rd.PRISAVIA.VertShear_DutchModel) Then
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 7, New String() {"45%", "20%", "35%"})
        Else
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"45%", "20%", "35%"})
        End If
        OutputBase.C1_FillTableCell(ctable, 0, 0, "Maximum applied shear ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.ns_Va, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The end diaphragm row is added for every client except SCIOman. When it is left out, row
        ' 1 stays blank.
        If (MelneNiaResourcesManager.Client <> SciMelneNiaUIClient.SCIOman) Then
            OutputBase.C1_FillTableCell(ctable, 1, 0, "Shear resistance of end diaphragm (MelneNia 225 only)", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_Pw, "#0.00 kN/m   ***test value"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        End If
        ' The proprietary model divides stored resistances by 1000 before printing in kN/m. The
        ' total printed on the last row is the stored ns_Vr, not a sum worked out here.
        If (m_rd.PRISAVIA.VertShear_DutchModel) Then
            Dim str1 As String = String.Format("1. ({0:#0.00} * {1:#0.00} * {2:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_nu_min, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp)
            Dim str2 As String = String.Format("2. ({0:#0.00} * {1:#0.00} * (100 * {2:#0.00} * {3:#0.00})^1/3) * {4:#0.00} * {5:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_C_Rdc, m_rd.PRISAVIA.VertShear_k, m_rd.PRISAVIA.VertShear_rho_l, m_rd.PRISAVIA.slab_fck, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp)
            OutputBase.C1_FillTableCell(ctable, 2, 0, "Vertical shear resistance in the troughs is the greater of:" & vbCrLf & str1 & vbCrLf & str2 & vbCrLf & "= " & Format(m_rd.PRISAVIA.VertShear_V_Rdc / 1000, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            str1 = String.Format("1. ({0:#0.00} * {1:#0.00} * {2:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_nu_min_mesh, m_rd.PRISAVIA.VertShear_bw_mesh, m_rd.PRISAVIA.VertShear_dp_mesh)
            str2 = String.Format("2. ({0:#0.00} * {1:#0.00} * (100 * {2:#0.00} * {3:#0.00})^1/3) * {4:#0.00} * {5:#0.00}) / 1000", m_rd.PRISAVIA.VertShear_C_Rdc_mesh, m_rd.PRISAVIA.VertShear_k_mesh, m_rd.PRISAVIA.VertShear_rho_l_mesh, m_rd.PRISAVIA.slab_fck, m_rd.PRISAVIA.VertShear_bw_mesh, m_rd.PRISAVIA.VertShear_dp_mesh)
            OutputBase.C1_FillTableCell(ctable, 3, 0, "Vertical shear resistance above the ribs is the greater of:" & vbCrLf & str1 & vbCrLf & str2 & vbCrLf & "= " & Format(m_rd.PRISAVIA.VertShear_V_Rdc_mesh / 1000, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            Dim str3 As String = String.Format("(1000 / {0:#0.00}) * 2 *{1:#0.00} * Cos({2:#0.00}) / 1000", m_rd.PRISAVIA.deck_wtr, m_rd.PRISAVIA.VertShear_Vlu, m_rd.PRISAVIA.VertShear_a)
            OutputBase.C1_FillTableCell(ctable, 4, 0, "Vertical shear resistance of the decking is:" & vbCrLf & str3 & "= " & Format(m_rd.PRISAVIA.VertShear_VRd_p / 1000, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)

            OutputBase.C1_FillTableCell(ctable, 5, 0, "Total vertical shear resistance is:= " & Format(m_rd.PRISAVIA.ns_Vr, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
        Else
            ' The standard model adds deck_Pw to both candidate expressions, and the stored ns_Vr
            ' is printed as the greater of the two.
            Dim str1 As String = String.Format("1. ({0:#0.00} * {1:#0.00} * {2:#0.00}) / 1000 + {3:#0.00}", m_rd.PRISAVIA.VertShear_nu_min, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp, m_rd.PRISAVIA.deck_Pw)
            Dim str2 As String = String.Format("2. ({0:#0.00} * {1:#0.00} * (100 * {2:#0.00} * {3:#0.00})^1/3) * {4:#0.00} * {5:#0.00}) / 1000 + {6:#0.00}", m_rd.PRISAVIA.VertShear_C_Rdc, m_rd.PRISAVIA.VertShear_k, m_rd.PRISAVIA.VertShear_rho_l, m_rd.PRISAVIA.slab_fck, m_rd.PRISAVIA.VertShear_bw, m_rd.PRISAVIA.VertShear_dp, m_rd.PRISAVIA.deck_Pw)
            OutputBase.C1_FillTableCell(ctable, 2, 0, "Vertical shear resistance is the greater of:" & vbCrLf & str1 & vbCrLf & str2 & vbCrLf & "= " & Format(m_rd.PRISAVIA.ns_Vr, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 4, 1)
        End If

        Dim shearTxt As String
        If (m_rd.PRISAVIA.ufs_hh <= 1) Then shearTxt = " < 1" Else shearTxt = " > 1"
        ' IIf returns an Object, which Option Strict Off turns into the Integer row index.
        shearRow = IIf(m_rd.PRISAVIA.VertShear_DutchModel, 6, 3)

        OutputBase.C1_FillTableCell(ctable, shearRow, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & shearTxt, m_rd.PRISAVIA.ns_Va, m_rd.PRISAVIA.ns_Vr, m_rd.PRISAVIA.ufs_hh), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)

        If (m_rd.PRISAVIA.ufs_hh <= 1) Then
            OutputBase.C1_FillTableCell(ctable, shearRow, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, shearRow, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If
        Doc.RenderBlock(ctable)

        '-------------------------------------------------------------------------------
        'Punching Shear
        C1_Caption2(Doc, "Punching Shear (BS EN 1994-1-1 Clause 9.7.6)", False)

        ' A punching unity factor of 0 is taken to mean that no concentrated load was applied, and
        ' only the N/A line is written.
        If (m_rd.PRISAVIA.ufs_pp = 0) Then
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 1, New String() {"100%"})
            OutputBase.C1_FillTableCell(ctable, 0, 0, "N/A - no concentrated loads have been applied", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            Doc.RenderBlock(ctable)

        Else
            ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 8, New String() {"30%", "20%", "50%"})

            OutputBase.C1_FillTableCell(ctable, 0, 0, "Critical load for punching shear ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The critical load is passed to the cell as it is, without a format pattern.
            OutputBase.C1_FillTableCell(ctable, 0, 1, m_rd.PRISAVIA.punch_failLoad, OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 1, 0, "At the critical concentrated load: ", OutputBase.Font_Regular, AlignHorzEnum.Near, 3, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 0, "Area of perimeter of concentrated load ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.punch_ShearA_conc, "#0.00 mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 3, 0, "Area of control perimeter ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.punch_ShearA_control, "#0.00 mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 4, 0, "Punching shear resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            ' The resistance shown is the smaller of the two calculated stresses, which governs.
            OutputBase.C1_FillTableCell(ctable, 4, 1, Format(Math.Min(m_rd.PRISAVIA.punch_nu_Rdmax, m_rd.PRISAVIA.punch_nu_Rdc), "#0.00 N/mm²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 5, 0, "Punching load ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 5, 1, Format(m_rd.PRISAVIA.punch_punchVMax, "#0.00 kN"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 6, 0, "Applied punching shear resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 6, 1, Format(m_rd.PRISAVIA.punch_punchVdes, "#0.00 kN"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 7, 0, "Unity Factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 7, 1, Format(m_rd.PRISAVIA.ufs_pp, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            If (m_rd.PRISAVIA.ufs_pp <= 1) Then
                OutputBase.C1_FillTableCell(ctable, 7, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)

            Else
                OutputBase.C1_FillTableCell(ctable, 7, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
            End If
            Doc.RenderBlock(ctable) 'ctable

        End If

    End Sub
    ''' <summary>
    ''' Writes the composite bending check: applied moment, stress block depth, lever arm, concrete
    ''' force and resistance. The unity factor shown is the stored ufs_ff. Example: 20 / 40 = 0.50.
    ''' </summary>
    Private Sub nsPrntBendingResistanceCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        ' printing bending check

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)
        '-------------------------------------------------------------------------------
        'Bending Resistance Check
        C1_Caption2(Doc, "Bending Resistance Check (BS EN 1994-1-1 Clause 9.7.2)", False)

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 6, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Applied bending moment ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.ns_Map, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 0, "Depth of concrete stress block ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.deck_dc, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 0, "Lever arm ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.deck_z, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


        OutputBase.C1_FillTableCell(ctable, 3, 0, "Compression in concrete ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.deck_Fcon, "#0.00 kN/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 4, 0, "Moment Resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.ns_MrP, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Dim txtI As String
        If (m_rd.PRISAVIA.ufs_ff <= 1) Then txtI = " < 1" Else txtI = " > 1"
        OutputBase.C1_FillTableCell(ctable, 5, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & txtI, m_rd.PRISAVIA.ns_Map, m_rd.PRISAVIA.ns_MrP, m_rd.PRISAVIA.ufs_ff), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)

        If (m_rd.PRISAVIA.ufs_ff <= 1) Then
            OutputBase.C1_FillTableCell(ctable, 5, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 5, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes the fire check. It works out the fire span and the unity factor here, while the UDL,
    ''' free moment and resistances are stored values. An empty table with no cells is appended
    ''' first, under the caption.
    ''' </summary>
    Private Sub nsPrntFireResistanceCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        C1_Caption2(Doc, "Fire Resistance", False)
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 3, New String() {"30%", "70%"})
        Doc.RenderBlock(ctable) 'ctable

        Dim Lv As Single
        ' For 225 mm decks with slab_continuity 2, the span is the clear span plus half the sum of
        ' the support and bearing widths; otherwise it is the clear span plus the bearing width,
        ' and either result is capped at the span. Example: 5.5 + (200 + 100) / 2000 = 5.65. Other
        ' decks subtract up to 150 mm of support width, so a 3.0 m span with a 200 mm support
        ' gives 2.85.
        If (m_rd.PRISAVIA.deck_h = 225) Then
            If m_rd.PRISAVIA.slab_continuity = 2 Then
                Lv = m_rd.PRISAVIA.deck_clearSpan + ((m_rd.PRISAVIA.supwidth + m_rd.PRISAVIA.deck_bearingW) / 2000)
            Else
                Lv = m_rd.PRISAVIA.deck_clearSpan + (m_rd.PRISAVIA.deck_bearingW / 1000)
            End If

            Lv = Math.Min(m_rd.PRISAVIA.span, Lv)
        Else
            Lv = m_rd.PRISAVIA.span - Math.Min(m_rd.PRISAVIA.supwidth, 150) / 1000
        End If

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 6, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Effective span in fire ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(Lv, "#0.00 m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Fire total UDL ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.out_Fire_total_UDL, "#0.00 kN/m²"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Fire free moment ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.fire_Ma, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)


        ' When the total resistance differs from the sagging resistance, both rows are shown.
        ' Otherwise row 3 stays blank and only the total appears.
        If (m_rd.PRISAVIA.fire_Mr <> m_rd.PRISAVIA.fire_Msag) Then

            OutputBase.C1_FillTableCell(ctable, 3, 0, "Moment resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 3, 1, Format(m_rd.PRISAVIA.fire_Msag, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

            OutputBase.C1_FillTableCell(ctable, 4, 0, "Total moment resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Else

            OutputBase.C1_FillTableCell(ctable, 4, 0, "Total moment resistance ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
            OutputBase.C1_FillTableCell(ctable, 4, 1, Format(m_rd.PRISAVIA.fire_Mr, "#0.00 kNm/m"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        End If

        OutputBase.C1_FillTableCell(ctable, 5, 0, "Unity Factor ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The fire unity factor is Ma / Mr, worked out here, not a stored ufs value. Example: 12 /
        ' 16 = 0.75 and PASS.
        OutputBase.C1_FillTableCell(ctable, 5, 1, Format(m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        If (m_rd.PRISAVIA.fire_Ma / m_rd.PRISAVIA.fire_Mr <= 1) Then
            OutputBase.C1_FillTableCell(ctable, 5, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 5, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes the section properties, then the imposed and total deflection checks. The inertias
    ''' here print in mm⁴ without the 10,000 conversion used in the input tables.
    ''' </summary>
    Private Sub nsPrntDeflectionCheck(Doc As C1.C1PrintDocument.C1PrintDocument)
        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        C1_Caption2(Doc, "Deflection", False)
        C1_Caption3Left(Doc, "Properties")
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 3, New String() {"30%", "70%"})
        OutputBase.C1_FillTableCell(ctable, 0, 0, "Modular ratio ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.slab_alpha, "#0.00"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Uncracked section inertia ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.slab_Ixu, "#0.00 mm4"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Cracked section inertia ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(m_rd.PRISAVIA.slab_Ixc, "#0.00 mm4"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        Doc.RenderBlock(ctable) 'ctable

        C1_Caption3Left(Doc, "Deflection Checks")

        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})
        OutputBase.C1_FillTableCell(ctable, 0, 0, "Imposed load deflection ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.ns_def, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 0, "Allowable deflection (20 mm max) ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The allowable imposed-load deflection is the lesser of 20 mm and the span in mm divided
        ' by lLoad_idL. Only a strictly smaller deflection is SATISFACTORY.
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(Math.Min(20, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_idL), "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If (m_rd.PRISAVIA.ns_def < Math.Min(20, 1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_idL)) Then
            OutputBase.C1_FillTableCell(ctable, 1, 2, "SATISFACTORY", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 1, 2, "UNSATISFACTORY", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Total deflection ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        ' The total deflection is the sum of ns_def, ns_defA and ns_defpr. Its limit is the
        ' smaller of lLoad_tdLA and the span in mm over lLoad_tdL. Example: Leff 6 m, ratio 250
        ' and a 30 mm cap give 24 mm. A total equal to the limit fails.
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format((m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA + m_rd.PRISAVIA.ns_defpr), "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 3, 0, "Allowable deflection ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 3, 1, Format(Math.Min(m_rd.PRISAVIA.lLoad_tdLA, (1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_tdL)), "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        If ((m_rd.PRISAVIA.ns_def + m_rd.PRISAVIA.ns_defA + m_rd.PRISAVIA.ns_defpr) < Math.Min(m_rd.PRISAVIA.lLoad_tdLA, (1000 * m_rd.PRISAVIA.slab_Leff / m_rd.PRISAVIA.lLoad_tdL))) Then
            OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 3, 2, "FAIL", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        End If

        Doc.RenderBlock(ctable) 'ctable

    End Sub
    ''' <summary>
    ''' Writes the dynamic inertia, the deflection and the natural frequency, worked out as 18 /
    ''' √(deflection in mm). Example: 9 mm gives 6.00 Hz. The unity factor prints lLoad_NFL over
    ''' that frequency, for example 4 / 6 = 0.67, and its value and status come from the stored
    ''' ufs_ll.
    ''' </summary>
    Private Sub nsDynamicSensitivityCheck(Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim ctable As New C1.C1PrintDocument.RenderTable(Doc)

        C1_Caption2(Doc, "Dynamic Sensitivity", False)
        ctable = OutputBase.C1_FillTable(Doc, "", OutputBase.Font_Caption2, 4, New String() {"30%", "20%", "50%"})

        OutputBase.C1_FillTableCell(ctable, 0, 0, "Dynamic inertia (cracked section) ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 0, 1, Format(m_rd.PRISAVIA.deck_Ix_dyn / 10000, "#0.00 cm4"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 1, 0, "Maximum deflection ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 1, 1, Format(m_rd.PRISAVIA.ns_defD, "#0.00 mm"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        OutputBase.C1_FillTableCell(ctable, 2, 0, "Frequency ", OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)
        OutputBase.C1_FillTableCell(ctable, 2, 1, Format(18 / Math.Sqrt(m_rd.PRISAVIA.ns_defD), "#0.00 Hz"), OutputBase.Font_Regular, AlignHorzEnum.Near, 1, 1)

        Dim txtB As String
        If (m_rd.PRISAVIA.ufs_ll <= 1) Then txtB = " < 1" Else txtB = " > 1"

        OutputBase.C1_FillTableCell(ctable, 3, 0, String.Format("Unity Factor = {0:#0.00}/{1:#0.00} = {2:#0.00}" & txtB, m_rd.PRISAVIA.lLoad_NFL, (18 / Math.Sqrt(m_rd.PRISAVIA.ns_defD)), m_rd.PRISAVIA.ufs_ll), OutputBase.Font_Regular, AlignHorzEnum.Near, 2, 1)

        ' The status fails only above 1, so a factor of exactly 1 shows PASS, which agrees with
        ' the " < 1" text above.
        If (m_rd.PRISAVIA.ufs_ll > 1) Then
            OutputBase.C1_FillTableCell(ctable, 3, 2, "FAIL ", OutputBase.Font_Regular, Color.Red, AlignHorzEnum.Far, 2, 1)
        Else
            OutputBase.C1_FillTableCell(ctable, 3, 2, "PASS ", OutputBase.Font_Regular, Color.Blue, AlignHorzEnum.Far, 2, 1)
        End If
        Doc.RenderBlock(ctable) 'ctable

    End Sub

End Class
