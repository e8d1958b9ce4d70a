' Builds a printed BS 5950 design report in a C1PrintDocument from a data object that the UI fills
' in. MelneniaReportData carries the project calculation object, the deck details and the job text
' fields. MelneniaBasicReportGenerator keeps a reference to that object in m_rd, and the derived
' BS5950 generator reads it and writes to it. generateBS5950Report first fills in defaults for
' missing text and then renders in a fixed order: page margins with header and footer, job details
' tables and input data. When the shared output type is FullOutput, it then adds the two stage
' sections. The unity factor table prints moments with PASS/FAIL remarks.
Imports C1.C1PrintDocument, System.IO, C1.Win.C1PrintPreview
Imports ComSlabRes
Imports PRISAVIA
Imports PRISAVIA.modGLB

#Region "Report data"
''' <summary>Melnenia report data that will be populated by the UI</summary>
Public Class MelneniaReportData

#Region "Report properties"
    ''' <summary>PRISAVIA object that holds the project data</summary>
    Public PRISAVIA As PRISAVIA.PRISAVIA_DLL.PRISAVIA = New PRISAVIA.PRISAVIA_DLL.PRISAVIA()
    Public design_code As design_code
    Public curVersion_index As curVersion_index
    Public deckDetails As modGLB.DeckDetails = New modGLB.DeckDetails()
    Public fibre_details As modGLB.fibre_details

    Public BendingMeth As Short

    ''' <summary>
    ''' These text fields may arrive as Nothing; ValidateReportData swaps every Nothing among them
    ''' for an empty string before any table cell is filled.
    ''' </summary>
    Public JobNo As String
    Public client As String
    Public clientName As String
    Public company As String
    Public DeckRef As String
    Public Engr As String
    Public FileName As String
    Public FilePath As String
    Public floorType As ReportCommonData.floor_type
    Public PrRef As String
    Public curProject As modGLB.currentProject

#End Region

End Class


''' <summary>
''' Holds the report data shared by derived generators and defines constants and enums common to
''' them.
''' </summary>
Public Class MelneniaBasicReportGenerator
    ''' <summary>member variable with the data to be used for generating the report</summary>
    Protected m_rd As MelneniaReportData

    ''' <summary>
    ''' When no data object is passed, only a message box is shown and m_rd stays Nothing, so later
    ''' report methods that read m_rd would raise a null reference.
    ''' </summary>
    Public Sub New(ByVal myReportData As MelneniaReportData) 'constructor
        If IsNothing(myReportData) Then
            MsgBox("Please send populated data from the interface")
            Exit Sub
        Else
            Me.m_rd = myReportData
        End If
    End Sub

#Region "Constants"

    ''' <summary>
    ''' CONSTRUCTION and NORMAL number the two stages, 0 and 1, that the full report covers.
    ''' </summary>
    Public Const CONSTRUCTION As Short = 0
    Public Const NORMAL As Short = 1
    Public segS As Single, nseg As Single
    Public Enum OutDevice
        All = CInt(0)
        Preview = CInt(1)
        Printer = CInt(2)
    End Enum

    Public Enum OutType
        All = CInt(0)
        SummaryOutput = CInt(1)
        FullOutput = CInt(2)
    End Enum

#End Region

    ''' <summary>
    ''' Leaves m_rd as Nothing; derived generators that print must use the constructor that takes a
    ''' data object.
    ''' </summary>
    Public Sub New()

    End Sub

End Class


Partial Public Class MelneniaBS5950ReportGenerator
    Inherits MelneniaBasicReportGenerator

    Private S1 As String = ""
    Private jj As Integer = 0

    ''' <summary>
    ''' Passes the data to the base constructor, which stores it in m_rd for every rendering method
    ''' below.
    ''' </summary>
    Public Sub New(ByVal myReportData As MelneniaReportData) 'constructor
        MyBase.New(myReportData)
    End Sub


    ''' <summary>
    ''' Order matters: page settings, header and footer are set before any block is rendered, then
    ''' job details and input data follow. The stage sections are added only when the shared
    ''' ReportCommonData.m_OutReportType is FullOutput, not this class's own OutType enum. Returns
    ''' True once rendering ends and False when validation refuses the data.
    ''' </summary>
    Public Function generateBS5950Report(ByVal C1Doc As C1.C1PrintDocument.C1PrintDocument) As Boolean
        ' Runs first because it replaces Nothing fields that the later cell-filling calls read.
        If ValidateReportData() Then
            Me.ouputPageSettingsHeaderFooter(C1Doc)
            Me.OutJobDetails(C1Doc)

            BS5950_OutInputData(C1Doc)
            If ReportCommonData.m_OutReportType = ReportCommonData.OutType.FullOutput Then
                BS5950_ConStage_melneNia(C1Doc)
                BS5950_NorStage_melneNia(C1Doc)
            End If
            Return True
        Else
            MsgBox("No report will be generated")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Margins are fixed at 20 top and bottom and 40 left and right. The header pairs the deck name
    ''' with a code title, and the footer pairs the full file path with the resource version.
    ''' </summary>
    Private Sub ouputPageSettingsHeaderFooter(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        Doc.PageSettings.Margins.Top = 20
        Doc.PageSettings.Margins.Bottom = 20
        Doc.PageSettings.Margins.Left = 40
        Doc.PageSettings.Margins.Right = 40

        Dim sHeaderText As String = ""
        ' Only version 2 with a ground floor drops Part 8 from the title. For example, curVersion
        ' 2 with ftGround gives "BS 5950 Parts 4 and 6", while any other floor type or any other
        ' version gives "Parts 4, 6 and 8".
        If m_rd.PRISAVIA.curVersion = 2 Then
            If m_rd.floorType = ReportCommonData.floor_type.ftGround Then
                sHeaderText = "BS 5950 Parts 4 and 6"
            Else
                sHeaderText = "BS 5950 Parts 4, 6 and 8 "
            End If
        Else
            sHeaderText = "BS 5950 Parts 4, 6 and 8 "
        End If
        ' The page number and page count placeholders are passed through as literal text for the
        ' print document to fill in per page.
        Doc.PageHeader.RenderObject = C1_Title(Doc, m_rd.deckDetails.Name, sHeaderText, "Page [@@PageNo@@] of [@@PageCount@@]", Font_Regular, False)

        Doc.PageFooter.RenderObject = C1_Footer(Doc, "File Name: " & m_rd.FilePath, "v" & MelneNiaResourcesManager.Version, New Font(fnt, 8, FontStyle.Regular), True)

    End Sub


    ''' <summary>
    ''' Renders three stacked tables: a title row, a four-row block of job fields with the current
    ''' date and time, and a filename and sign-off row. Each RenderBlock call places the table
    ''' filled just before it, so RT can be reused for the next table.
    ''' </summary>
    Private Sub OutJobDetails(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim RT As RenderTable = New RenderTable(Doc)
        RT = C1_FillTable(Doc, "", Font_Caption2, 4, {"30%", "40%", "30%"})
        C1_FillTableCell(RT, 0, 0, "LORVARA ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 1, MelneNiaResourcesManager.ReportTitle, Font_Regular, AlignHorzEnum.Center, 1, 1)
        C1_FillTableCell(RT, 0, 2, "v" & MelneNiaResourcesManager.Version, Font_Regular, AlignHorzEnum.Right, 1, 1)
        Doc.RenderBlock(RT)

        RT = C1_FillTable(Doc, "", Font_Caption2, 5, {"40%", "30%", "20%", "15%"})
        C1_FillTableCell(RT, 1, 0, "JOB REFERENCE:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 1, 1, m_rd.PrRef, Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 1, 2, "Date:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' Date and time come from the clock at render time, not from the project data, so
        ' reprinting the same file shows a new stamp.
        C1_FillTableCell(RT, 1, 3, Format(Date.Now, "dd/M/yyyy"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 2, 0, "DECK REFERENCE:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' For one specific client value, the deck cell shows the trimmed deck name from
        ' deckDetails; otherwise it shows the free-text DeckRef.
        C1_FillTableCell(RT, 2, 1, IIf(MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.IBS, Trim(m_rd.deckDetails.Name), m_rd.DeckRef), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 2, 2, "Time:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 2, 3, Format(Date.Now, "H:mm:ss"), Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 3, 0, "COMPANY NAME:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 1, m_rd.company, Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 2, "Job No.: ", Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 3, 3, m_rd.JobNo, Font_Regular, AlignHorzEnum.Left, 1, 1)

        C1_FillTableCell(RT, 4, 0, "CLIENT NAME:", Font_Regular, AlignHorzEnum.Left, 1, 1)
        ' The client value spans two columns, so it can use the width left empty by the missing
        ' label pair on this row.
        C1_FillTableCell(RT, 4, 1, m_rd.client, Font_Regular, AlignHorzEnum.Left, 2, 1)
        Doc.RenderBlock(RT)


        RT = C1_FillTable(Doc, "", Font_Caption2, 1, {"15%", "15%", "10%", "25%", "15%", "20%"})
        C1_FillTableCell(RT, 0, 0, "FILENAME:", Font_Bold, AlignHorzEnum.Left, 1, 1)
        ' Only the file name part of FilePath is shown here, e.g. a path ending "\deck.slb" prints
        ' "deck.slb", while the footer prints the whole path.
        C1_FillTableCell(RT, 0, 1, IO.Path.GetFileName(m_rd.FilePath), Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 2, "Calcs by:", Font_Bold, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 3, m_rd.Engr, Font_Regular, AlignHorzEnum.Left, 1, 1)
        C1_FillTableCell(RT, 0, 4, "Checked by:", Font_Bold, AlignHorzEnum.Left, 1, 1)
        ' The checker cell is left blank so it can be filled in by hand on paper.
        C1_FillTableCell(RT, 0, 5, "", Font_Regular, AlignHorzEnum.Left, 1, 1)

        Doc.RenderBlock(RT)
    End Sub

    ''' <summary>
    ''' Works on the shared data object in place, so the defaults it writes stay with the caller's
    ''' MelneniaReportData after the report is done. It returns True after setting them.
    ''' </summary>
    Private Function ValidateReportData() As Boolean
        If IsNothing(m_rd.client) Then m_rd.client = ""
        If IsNothing(m_rd.clientName) Then m_rd.clientName = ""
        If IsNothing(m_rd.company) Then m_rd.company = ""
        If IsNothing(m_rd.DeckRef) Then m_rd.DeckRef = ""
        If IsNothing(m_rd.Engr) Then m_rd.Engr = ""
        If IsNothing(m_rd.FileName) Then m_rd.FileName = ""
        If IsNothing(m_rd.FilePath) Then m_rd.FilePath = ""
        ' A floor type treated as missing falls back to ground floor, which picks the shorter
        ' header title for version 2.
        If IsNothing(m_rd.floorType) Then m_rd.floorType = ReportCommonData.floor_type.ftGround
        If IsNothing(m_rd.PrRef) Then m_rd.PrRef = ""
        If IsNothing(m_rd.JobNo) Then m_rd.JobNo = ""
        If IsNothing(m_rd.curVersion_index) Then m_rd.curVersion_index = ""
        If IsNothing(m_rd.design_code) Then m_rd.design_code = design_code.Undefined

        If m_rd.PRISAVIA.NUMALL Then
            For n As Integer = 1 To CInt(m_rd.PRISAVIA.NUMALL)
                Try
                Catch ex As Exception
                End Try


            Next
        End If
        Return True
    End Function

#Region "Print reports"

    ''' <summary>
    ''' Builds a six-column unity factor table. A continuous span gets one Span row; any other span
    ''' type gets a support row followed by a Span row.
    ''' </summary>
    Private Sub nsPrintTableUF(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)

        Dim RT As RenderTable = New RenderTable(Doc)
        C1_Caption2(Doc, "Unity Factors:", False)
        RT = C1_FillTable(Doc, "", Font_Caption2, 10, {"25%", "15%", "15%", "15%", "15%", "15%"})
        C1_FillTableCell(RT, 0, 1, "Location(m)", Font_Regular, AlignHorzEnum.Center, 1, 1)
        C1_FillTableCell(RT, 0, 2, "Applied Moment (kNm)", Font_Regular, AlignHorzEnum.Center, 1, 1)
        C1_FillTableCell(RT, 0, 3, "Moment Capacity (kNm)", Font_Regular, AlignHorzEnum.Center, 1, 1)
        C1_FillTableCell(RT, 0, 4, "Unity Factor", Font_Regular, AlignHorzEnum.Center, 1, 1)
        C1_FillTableCell(RT, 0, 5, "Remarks", Font_Regular, AlignHorzEnum.Center, 1, 1)

        Dim ss As String
        If m_rd.PRISAVIA.spanType <> ReportCommonData.Condition.Continuous Then
            ' The support row label depends on span type: "Central Support" for Simply, "1st Int.
            ' Support" for any other span type that is not Continuous.
            If m_rd.PRISAVIA.spanType = ReportCommonData.Condition.Simply Then
                C1_FillTableCell(RT, 1, 0, "Central Support", Font_Regular, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(RT, 1, 0, "1st Int. Support", Font_Regular, AlignHorzEnum.Center, 1, 1)
            End If

            ' The support location is read from Fire_xi at index numOfSpan.
            C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.Fire_xi(m_rd.PRISAVIA.numOfSpan), "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)

            ' When Fire_UF2 equals exactly 2.99, the applied moment cell shows N/A instead of a
            ' number. The span row below follows the same test.
            If m_rd.PRISAVIA.Fire_UF2 <> 2.99 Then
                C1_FillTableCell(RT, 1, 2, Format(m_rd.PRISAVIA.FibreMaxSupMom, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(RT, 1, 2, "N/A", Font_Regular, AlignHorzEnum.Center, 1, 1)
            End If

            ' The capacity is scaled down by 1,000,000 before display, so a stored 12,345,678
            ' prints as 12.3.
            C1_FillTableCell(RT, 1, 3, Format(m_rd.PRISAVIA.Max_mom / 1000000, "0.0"), Font_Regular, AlignHorzEnum.Center, 1, 1)

            C1_FillTableCell(RT, 1, 4, Format(m_rd.PRISAVIA.Fire_UF2, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)

            ' Only a factor strictly above 1 fails. A factor of exactly 1 passes, but 1.004 fails
            ' even though it is printed as "1.00".
            If m_rd.PRISAVIA.Fire_UF2 > 1 Then
                ss = "FAIL"
                C1_FillTableCell(RT, 1, 5, ss, Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            Else
                ss = "PASS"
                C1_FillTableCell(RT, 1, 5, ss, Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
            End If

            C1_FillTableCell(RT, 2, 0, "Span", Font_Regular, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(RT, 2, 1, Format(m_rd.PRISAVIA.FibreMaxSpanLoc, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)

            If m_rd.PRISAVIA.Fire_UF2 <> 2.99 Then
                C1_FillTableCell(RT, 2, 2, Format(m_rd.PRISAVIA.FibreMaxSpanMom, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(RT, 2, 2, "N/A", Font_Regular, AlignHorzEnum.Center, 1, 1)
            End If


            ' The span row pairs Min_mom with Fire_UF1, while the support row above pairs Max_mom
            ' with Fire_UF2.
            C1_FillTableCell(RT, 2, 3, Format(m_rd.PRISAVIA.Min_mom / 1000000, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(RT, 2, 4, Format(m_rd.PRISAVIA.Fire_UF1, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            If m_rd.PRISAVIA.Fire_UF1 > 1 Then
                C1_FillTableCell(RT, 2, 5, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            Else
                C1_FillTableCell(RT, 2, 5, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
            End If

        Else

            C1_FillTableCell(RT, 1, 0, "Span", Font_Regular, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(RT, 1, 1, Format(m_rd.PRISAVIA.FibreMaxSpanLoc, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(RT, 1, 2, Format(m_rd.PRISAVIA.FibreMaxSpanMom, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)

            C1_FillTableCell(RT, 1, 3, Format(m_rd.PRISAVIA.Min_mom / 1000000, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            C1_FillTableCell(RT, 1, 4, Format(m_rd.PRISAVIA.Fire_UF1, "0.00"), Font_Regular, AlignHorzEnum.Center, 1, 1)
            If m_rd.PRISAVIA.Fire_UF1 > 1 Then
                C1_FillTableCell(RT, 1, 5, "FAIL", Font_Regular, Color.Red, AlignHorzEnum.Center, 1, 1)
            Else

                C1_FillTableCell(RT, 1, 5, "PASS", Font_Regular, Color.Blue, AlignHorzEnum.Center, 1, 1)
            End If

        End If

        ' Bottom borders are drawn under rows 0 to 2 even when the continuous case fills only rows
        ' 0 and 1.
        For ni As Integer = 0 To CInt(2)
            RT.Body.Rows(ni).Style.Borders.Bottom.Empty = False
        Next
        ' Turns on full borders for all six columns, so the table is drawn as a grid.
        For ni As Integer = 0 To CInt(5)
            RT.Columns(ni).Style.Borders.AllEmpty = False
        Next

        Doc.RenderBlock(RT)

    End Sub

#End Region

End Class
#End Region
