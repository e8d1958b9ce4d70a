''' <summary>
''' A set of shared fonts and helper routines that build, fill, style and render C1PrintDocument
''' content for a report. Caption and text routines write block text straight into the document;
''' each one briefly changes the document-level top (and sometimes bottom) spacing and then restores
''' it. Table work follows a fixed order: a C1_FillTable overload resets a RenderTable and adds its
''' body rows and percent-width columns. The fill, header, footer and styling routines then address
''' that table's rows and columns by index, and the caller or a verification routine passes it to
''' Doc.RenderBlock. The fonts and the family name fnt are module-level state used by every routine.
''' </summary>
Public Module OutputBase

    ''' <summary>
    ''' Font family for every font built here. The Font fields below read it once, when the module
    ''' initializes, so changing it later only affects the 8-point cell fonts that C1_Title and
    ''' C1_Footer create on each call.
    ''' </summary>
    Public fnt As String = "Arial Unicode MS"

    ''' <summary>
    ''' Caption fonts. C1_Caption1 uses Font_Caption1; C1_Caption2, C1_Caption3, C1_Caption3Left and
    ''' C1_Caption3Tight all use the 10-point bold Font_Caption2.
    ''' </summary>
    Public Font_Caption1 = New Font(fnt, 11, FontStyle.Bold Or FontStyle.Underline)
    Public Font_Caption2 = New Font(fnt, 10, FontStyle.Bold)
    Public Font_Caption3 = New Font(fnt, 9, FontStyle.Bold)
    Public Font_Caption4 = New Font(fnt, 10, FontStyle.Regular)

    ''' <summary>
    ''' 9-point body fonts. Font_Regular is the default for table fills and blank lines, Font_Bold
    ''' carries PASS/FAIL verdicts and bold regular text, and Font_Italic is used by C1_Italic.
    ''' </summary>
    Public Font_Regular = New Font(fnt, 9, FontStyle.Regular)
    Public Font_Bold = New Font(fnt, 9, FontStyle.Bold)
    Public Font_Italic = New Font(fnt, 9, FontStyle.Italic)

    '*******************************************************************************
    Public Function C1_Title(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal TextL As String, ByVal TextC As String, ByVal TextR As String, ByVal TextFont As Font, ByVal AlignOnBottom As Boolean) As C1.C1PrintDocument.RenderTable
        ' Builds a one-row banner with left, centred and right text, all bottom-aligned. Cell text
        ' always uses an 8-point regular font built from fnt, not the TextFont argument. The
        ' caller places the returned table.
        Dim Table = New C1.C1PrintDocument.RenderTable(Doc)
        With Table
            .StyleTableCell.BorderTableVert.Empty = True
            .StyleTableCell.Font = New Font(fnt, 8, FontStyle.Regular)
            With .Style
                ' All borders are cleared first, then exactly one 1-point rule is turned back on.
                ' With AlignOnBottom True, the top border is drawn and the bottom stays empty;
                ' with False, only the bottom border is drawn.
                .Borders.AllEmpty = True
                .Borders.Top.Empty = Not AlignOnBottom
                ' A width is set only on the border that was left visible, so the empty side stays
                ' undrawn.
                If Not (.Borders.Top.Empty) Then .Borders.Top.WidthPt = 1
                .Borders.Bottom.Empty = AlignOnBottom
                If Not (.Borders.Bottom.Empty) Then .Borders.Bottom.WidthPt = 1
                .AlignChildrenVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Padding = New C1.C1PrintDocument.UnitRectangle(0, 0, 0, 0, C1.C1PrintDocument.UnitTypeEnum.Point)
            End With
            .WidthStr = "100%"
            ' Three equal percentage columns of the 100% table width; together 33% + 33% + 33%
            ' gives 99%.
            .Columns.AddSome(3)
            .Columns(0).WidthStr = "33%"
            .Columns(0).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            .Columns(1).WidthStr = "33%"
            .Columns(1).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            .Columns(2).WidthStr = "33%"
            .Columns(2).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            With .Body
                .Rows.Add()
                ' A fixed 26-pixel row; with bottom vertical alignment, all three texts share the
                ' row's lower edge.
                .Rows(0).HeightUnit.UnitValue = "26pix"
                .Cell(0, 0).RenderText.Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Near
                .Cell(0, 0).RenderText.Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Cell(0, 0).RenderText.Text = TextL
                .Cell(0, 1).RenderText.Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Center
                .Cell(0, 1).RenderText.Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Cell(0, 1).RenderText.Text = TextC
                .Cell(0, 2).RenderText.Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Far
                .Cell(0, 2).RenderText.Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Cell(0, 2).RenderText.Text = TextR
            End With
        End With
        Return Table
    End Function

    '*******************************************************************************
    Public Function C1_Footer(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, _
                                 ByVal TextL As String, _
                                 ByVal TextR As String, _
                                 ByVal TextFont As Font, _
                                 ByVal AlignOnBottom As Boolean) As C1.C1PrintDocument.RenderTable
        ' Same border rule as C1_Title, but with two columns (80% and 20%) and a 52-pixel row,
        ' twice the title height. The text is top-aligned, so the wider left text has room to wrap
        ' downward. Cells again use an 8-point font from fnt, not TextFont.
        Dim Table = New C1.C1PrintDocument.RenderTable(Doc)
        With Table
            .StyleTableCell.BorderTableVert.Empty = True
            .StyleTableCell.Font = New Font(fnt, 8, FontStyle.Regular)
            With .Style
                .Borders.AllEmpty = True
                .Borders.Top.Empty = Not AlignOnBottom
                If Not .Borders.Top.Empty Then .Borders.Top.WidthPt = 1
                .Borders.Bottom.Empty = AlignOnBottom
                If Not .Borders.Bottom.Empty Then .Borders.Bottom.WidthPt = 1
                .AlignChildrenVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Padding = New C1.C1PrintDocument.UnitRectangle(0, 0, 0, 0, C1.C1PrintDocument.UnitTypeEnum.Point)
            End With
            .WidthStr = "100%"
            .Columns.AddSome(2)
            .Columns(0).WidthStr = "80%"
            .Columns(0).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            .Columns(1).WidthStr = "20%"
            .Columns(1).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            With .Body
                .Rows.Add()
                .Rows(0).HeightUnit.UnitValue = "52pix"
                .Cell(0, 0).RenderText.Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Near
                .Cell(0, 0).RenderText.Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Near
                .Cell(0, 0).RenderText.Text = TextL
                .Cell(0, 1).RenderText.Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Far
                .Cell(0, 1).RenderText.Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Near
                .Cell(0, 1).RenderText.Text = TextR


            End With
        End With

        Return Table
    End Function

    'CAPTIONS
    '*******************************************************************************
    Public Sub C1_Caption1(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String)
        ' Top and bottom spacing are saved as numbers and written back after rendering, so the 5
        ' mm gaps apply only to this centred caption and not to blocks rendered later from the
        ' same document style.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Dim Bottom1 As Single = Doc.Style.Spacing.Bottom
        Doc.Style.Spacing.TopUnit.UnitValue = "5mm"
        Doc.Style.Spacing.BottomUnit.UnitValue = "5mm"
        Doc.RenderBlockText(Text, Font_Caption1, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Center)
        Doc.Style.Spacing.Top = Top1
        Doc.Style.Spacing.Bottom = Bottom1
    End Sub
    '*******************************************************************************
    Public Sub C1_Caption2(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String, Optional newpage As Boolean = False)
        ' The page break comes before the spacing is saved, so the caption starts the new page
        ' with a 2 mm top gap, left-aligned; bottom spacing is left as it is.
        If newpage Then Doc.NewPage()
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "2mm"
        Doc.RenderBlockText(Text, Font_Caption2, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Near)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_Caption3(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String)
        ' Centred bold caption in Font_Caption2 with a 5 mm gap above; only the top spacing is
        ' changed and restored.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "5mm"
        Doc.RenderBlockText(Text, Font_Caption2, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Center)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_Caption3Left(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String)
        ' Same font as C1_Caption3 but left-aligned, with no gap above.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "0mm"
        Doc.RenderBlockText(Text, Font_Caption2, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Near)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_Caption3Tight(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String)
        ' Same as C1_Caption3 but with no gap above, for captions placed directly under earlier
        ' content.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "0mm"
        Doc.RenderBlockText(Text, Font_Caption2, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Center)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_Italic(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String)
        ' Centred italic line with a 5 mm gap above, restoring the previous top spacing
        ' afterwards.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "5mm"
        Doc.RenderBlockText(Text, Font_Italic, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Center)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_Regular(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Text As String, Optional ByVal Bold As Boolean = False, Optional ByVal Red As Boolean = False)
        ' Left-aligned 9-point text with no gap above. For example, Bold=True and Red=False
        ' selects Font_Bold in black; Red=True alone gives regular red text.
        Dim Top1 As Single = Doc.Style.Spacing.Top
        Doc.Style.Spacing.TopUnit.UnitValue = "0mm"
        Doc.RenderBlockText(Text, IIf(Bold, Font_Bold, Font_Regular), IIf(Red, Color.Red, Color.Black), C1.C1PrintDocument.AlignHorzEnum.Near)
        Doc.Style.Spacing.Top = Top1
    End Sub
    '*******************************************************************************
    Public Sub C1_NextLine(ByVal Doc As C1.C1PrintDocument.C1PrintDocument)
        ' Renders a lone line feed to leave one blank line of Font_Regular height, using whatever
        ' spacing the document style currently holds.
        Doc.RenderBlockText(vbLf, Font_Regular, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Near)
    End Sub

    'TABLES
    '*******************************************************************************
    Public Sub C1_FillTable(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Rows As Integer, ByVal ParamArray Columns() As String)
        ' The short form passes an empty title, so no header row is created, and uses Font_Regular
        ' as the unused title font.
        C1_FillTable(Doc, Table, "", Font_Regular, Rows, Columns)
    End Sub
    '*******************************************************************************
    Public Sub C1_FillTable(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, _
                            ByVal Table As C1.C1PrintDocument.RenderTable, _
                            ByVal Title As String, _
                            ByVal TitleFont As Font, _
                            ByVal Rows As Integer, _
                            ByVal ParamArray Columns() As String)
        ' Header, footer, body rows and columns are all cleared first, so a RenderTable can be
        ' reused; anything it held before is discarded.
        With Table
            .Header.Rows.Clear()
            .Footer.Rows.Clear()
            .Body.Rows.Clear()
            .Columns.Clear()
            ' Removes the inner grid lines and the body's outer border; the cell-style settings
            ' below repeat the inner part.
            C1_SetTableBorders(Table, False, False)

            With .StyleTableCell
                ' Images placed in cells are scaled to fit the cell with their aspect ratio kept,
                ' aligned left and centred vertically.
                .ImageAlign.BestFit = True
                .ImageAlign.KeepAspectRatio = True
                .ImageAlign.AlignHorz = C1.C1PrintDocument.ImageAlignHorzEnum.Near
                .ImageAlign.AlignVert = C1.C1PrintDocument.ImageAlignVertEnum.Center
                .ImageAlign.StretchHorz = True
                .ImageAlign.StretchVert = True
                .BorderTableVert.Empty = True
                .BorderTableHorz.Empty = True
                .ShapeLine.WidthPt = 1
                .Padding = New C1.C1PrintDocument.UnitRectangle(0, 0, 0, 0, C1.C1PrintDocument.UnitTypeEnum.Point)
            End With
            With .Style
                .Borders.AllEmpty = True
            End With
            ' Pre-creates Rows empty body rows that later calls address by index; C1_AddTableRow
            ' appends beyond them, and Rows=0 leaves an empty body.
            .Body.Rows.AddSome(Rows)
            .WidthStr = "100%"
            Dim c_str As String, c As Integer
            ' One column is added per width string, in argument order. For example,
            ' {"30%","60%","10%"} gives three columns; the widths are not checked to add up to
            ' 100%.
            For Each c_str In Columns
                c = .Columns.Add
                .Columns(c).WidthStr = c_str
                .Columns(c).WidthUnit.Type = C1.C1PrintDocument.UnitTypeEnum.Percent
            Next
            'table title
            If Title <> "" Then
                ' The title takes header row 0 and spans every column just added, so it sits
                ' across the full table width; C1_AddTableHeader appends its rows after it.
                .Header.Rows.Add()
                With .Header.Cell(0, 0)
                    .SpanColumns = Columns.Length

                    With .RenderText
                        .Style.Spacing.TopUnit.UnitValue = "2mm"
                        .Style.TextColor = Color.Black
                        .Style.Font = TitleFont
                        .Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Near
                        .Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                        .Text = Title
                    End With
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Convenience form that creates the table on Doc. The caller still fills it and passes it to
    ''' Doc.RenderBlock.
    ''' </summary>
    Public Function C1_FillTable(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Rows As Integer, ByVal ParamArray Columns() As String) As C1.C1PrintDocument.RenderTable
        Dim Table = New C1.C1PrintDocument.RenderTable(Doc)
        C1_FillTable(Doc, Table, Rows, Columns)
        Return Table
    End Function

    '*******************************************************************************
    Public Function C1_FillTable(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Title As String, ByVal TitleFont As Font, ByVal Rows As Integer, ByVal ParamArray Columns() As String) As C1.C1PrintDocument.RenderTable
        Dim Table = New C1.C1PrintDocument.RenderTable(Doc)
        C1_FillTable(Doc, Table, Title, TitleFont, Rows, Columns)
        Return Table
    End Function
    '*******************************************************************************
    Public Sub C1_FillTableCell(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, _
                                ByVal Column As Integer, ByVal Text As String, ByVal TextFont As Font, _
                                ByVal TextColor As Color, Optional ByVal TextAlignHorz As C1.C1PrintDocument.AlignHorzEnum = C1.C1PrintDocument.AlignHorzEnum.Left, _
                                Optional ByVal SpanColumns As Integer = 1, Optional ByVal SpanRows As Integer = 1)
        ' Row and Column index body cells. Spans are written only when above 1, so a call with the
        ' defaults leaves any earlier span on the cell unchanged. For example, SpanColumns=3 at
        ' column 0 merges columns 0 to 2. Text is always bottom-aligned.
        With Table.Body.Cell(Row, Column)
            If SpanRows > 1 Then .SpanRows = SpanRows
            If SpanColumns > 1 Then .SpanColumns = SpanColumns
            With .RenderText
                .Style.TextColor = TextColor
                .Style.Font = TextFont
                .Style.TextAlignHorz = TextAlignHorz
                .Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                .Text = Text
            End With
        End With
    End Sub

    '*******************************************************************************
    Public Sub C1_FillTableCell(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, _
                                ByVal Column As Integer, ByVal Text As String, Optional ByVal TextFont As Font = Nothing, _
                                Optional ByVal TextAlignHorz As C1.C1PrintDocument.AlignHorzEnum = C1.C1PrintDocument.AlignHorzEnum.Left, _
                                Optional ByVal SpanColumns As Integer = 1, Optional ByVal SpanRows As Integer = 1)
        ' Black-text form; it is also the overload picked by C1_FillTableRow, whose sixth argument
        ' is an alignment, not a colour.
        C1_FillTableCell(Table, Row, Column, Text, TextFont, Color.Black, TextAlignHorz, SpanColumns, SpanRows)
    End Sub
    '*******************************************************************************
    Public Sub C1_FillTableRow(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, ByVal TextFont As Font, ByVal TextAlignHorz As C1.C1PrintDocument.AlignHorzEnum, ByVal ParamArray Texts() As String)
        ' Text index i goes to column i. Empty strings are skipped, leaving that cell as it was:
        ' {"A","","C"} writes only columns 0 and 2.
        For i = 0 To Texts.Length - 1
            If Texts(i) <> "" Then C1_FillTableCell(Table, Row, i, Texts(i), TextFont, TextAlignHorz)
        Next
    End Sub
    '*******************************************************************************
    Public Sub C1_FillTableRow(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, ByVal ParamArray Texts() As String)
        ' Defaults to Font_Regular, left-aligned.
        C1_FillTableRow(Table, Row, Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Near, Texts)
    End Sub
    '*******************************************************************************
    Public Function C1_AddTableRow(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal TextFont As Font, ByVal TextAlignHorz As C1.C1PrintDocument.AlignHorzEnum, ByVal ParamArray Texts() As String) As Integer
        ' The value returned by Rows.Add is used as the new row's index. With no texts, the row
        ' stays blank and its index is returned so the caller can fill cells afterwards.
        Dim Row = Table.Body.Rows.Add()
        If Texts.Length > 0 Then C1_FillTableRow(Table, Row, TextFont, TextAlignHorz, Texts)
        Return Row
    End Function

    '*******************************************************************************
    Public Function C1_AddTableRow(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal ParamArray Texts() As String) As Integer
        ' Defaults to Font_Regular, left-aligned.
        Return C1_AddTableRow(Table, Font_Regular, C1.C1PrintDocument.AlignHorzEnum.Near, Texts)
    End Function
    '*******************************************************************************
    Public Sub C1_AddTableHeader(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal HeaderFont As Font, ByVal ParamArray Texts() As String)
        ' c indexes Texts; it starts at -1 and is incremented before use, so the first new header
        ' row gets Texts(0).
        Dim r As Integer, c As Integer = -1
        With Table.Header
            ' New rows are appended after any existing header rows. For example, after a
            ' C1_FillTable title in row 0, two texts land in rows 1 and 2, since the loop starts
            ' at Count - Texts.Length.
            .Rows.AddSome(Texts.Length)
            ' The 2 mm top spacing applies to the whole header group and is set again on every
            ' call.
            .Style.Spacing.TopUnit.UnitValue = "2mm"
            For r = Table.Header.Rows.Count - Texts.Length To Table.Header.Rows.Count - 1
                c = c + 1

                ' The span uses the column count at call time, so columns must already exist from
                ' C1_FillTable before headers are added.
                .Cell(r, 0).SpanColumns = Table.Columns.Count
                With .Cell(r, 0).RenderText
                    .Style.TextColor = Color.Black
                    .Style.Font = HeaderFont
                    .Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Near
                    .Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                    .Text = Texts(c)
                End With
            Next
        End With
    End Sub
    '*******************************************************************************
    Public Sub C1_AddTableFooter(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal FooterFont As Font, ByVal FooterColor As Color, ByVal ParamArray Texts() As String)
        ' Same scheme as C1_AddTableHeader: texts go into footer rows appended after the existing
        ' ones, each spanning all current columns, with the given colour.
        Dim r As Integer, c As Integer = -1
        With Table
            .Footer.Rows.AddSome(Texts.Length)
            For r = .Footer.Rows.Count - Texts.Length To .Footer.Rows.Count - 1
                c = c + 1
                .Footer.Cell(r, 0).SpanColumns = .Columns.Count
                With .Footer.Cell(r, 0).RenderText
                    .Style.TextColor = FooterColor
                    .Style.Font = FooterFont
                    .Style.TextAlignHorz = C1.C1PrintDocument.AlignHorzEnum.Near
                    .Style.TextAlignVert = C1.C1PrintDocument.AlignVertEnum.Bottom
                    .Text = Texts(c)
                End With
            Next
        End With
    End Sub
    '*******************************************************************************
    Public Sub C1_AddTableFooter(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal FooterFont As Font, ByVal ParamArray Texts() As String)
        ' Black-text footer.
        C1_AddTableFooter(Table, FooterFont, Color.Black, Texts)
    End Sub
    '*******************************************************************************
    Public Sub C1_SetTableBorders(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Outer As Boolean, ByVal Inner As Boolean, Optional ByVal OnlyColumns As Boolean = False)
        ' Inner controls the grid lines between cells; OnlyColumns suppresses only the horizontal
        ' ones. For example, (True, True, True) gives an outer box with column dividers but no row
        ' lines. Outer applies to the body's border only.
        Table.StyleTableCell.BorderTableHorz.Empty = Not Inner Or OnlyColumns
        Table.StyleTableCell.BorderTableVert.Empty = Not Inner
        Table.Body.Style.Borders.AllEmpty = Not Outer
    End Sub
    '*******************************************************************************
    Public Sub C1_SetTableBackColor(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal HeaderRowsCount As Integer)
        ' Rows before HeaderRowsCount keep their colour. From there on, bands of four rows
        ' alternate starting with white, because IsGray flips on the first pass: rows H to H+3 are
        ' white and H+4 to H+7 light gray. The initial LightGray in Color1 is replaced before it
        ' is ever used.
        Dim IsGray As Boolean = True
        Dim Color1 As Color = Color.LightGray

        For r = HeaderRowsCount To Table.Body.Rows.Count - 1
            If (r - HeaderRowsCount) Mod 4 = 0 Then
                IsGray = Not (IsGray)
                Color1 = IIf(IsGray, Color.LightGray, Color.White)

            End If
            Table.Body.Rows(r).Style.BackColor = Color1
        Next
    End Sub
    '*******************************************************************************
    Public Sub C1_SetTableRowHeight(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Height As String)
        ' Every body row gets the same fixed height, for example "5mm". AutoHeight is turned off
        ' so content cannot grow the row; header and footer rows are not touched.
        Dim Row_ As C1.C1PrintDocument.TableRow
        For Each Row_ In Table.Body.Rows
            Row_.AutoHeight = False
            Row_.HeightUnit.UnitValue = Height
        Next
    End Sub
    '*******************************************************************************
    Public Sub C1_HighlightTableRow(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, ByVal TextFont As Font, ByVal TextColor As Color, ByVal ParamArray Columns() As Integer)
        ' With no column indices given, every column of the row is restyled; otherwise only the
        ' listed ones. Only the font and colour change, while the text and alignment stay.
        If Columns.Length = 0 Then
            For c = 0 To Table.Columns.Count - 1
                With Table.Body.Cell(Row, c).RenderText

                    .Style.Font = TextFont
                    .Style.TextColor = TextColor
                End With
            Next
        Else
            For Each c In Columns
                With Table.Body.Cell(Row, c).RenderText

                    .Style.Font = TextFont
                    .Style.TextColor = TextColor
                End With
            Next
        End If
    End Sub
    '*******************************************************************************
    Public Sub C1_FillTableEx(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Rows As Integer)
        ' Standard three-column layout (30%, 60%, 10%); the verification routines below write
        ' their verdict into column 2, the narrow 10% one.
        C1_FillTable(Doc, Table, Rows, {"30%", "60%", "10%"})
    End Sub
    '*******************************************************************************
    Public Sub C1_FillTableEx(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Rows As Integer, ByVal Title As String, ByVal TitleFont As Font)
        ' Same layout with a spanning title row above it.
        C1_FillTable(Doc, Table, Title, TitleFont, Rows, {"30%", "60%", "10%"})
    End Sub

    'SPECIAL VER/VEL
    '
    '*******************************************************************************
    Public Sub C1_Verification(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, ByVal Pass As Boolean)
        ' Writes a bold, right-aligned verdict into column 2 of the row: blue PASS or red FAIL.
        ' The table needs at least three columns, as laid out by C1_FillTableEx.
        C1_FillTableCell(Table, Row, 2, IIf(Pass, "PASS", "FAIL"), Font_Bold, IIf(Pass, Color.Blue, Color.Red), C1.C1PrintDocument.AlignHorzEnum.Far)
    End Sub

    '*******************************************************************************
    Public Sub C1_Verification2(ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Row As Integer, ByVal Pass As Boolean)
        ' Same as C1_Verification, but a failing result reads UNSATISFACTORY.
        C1_FillTableCell(Table, Row, 2, IIf(Pass, "PASS", "UNSATISFACTORY"), Font_Bold, IIf(Pass, Color.Blue, Color.Red), C1.C1PrintDocument.AlignHorzEnum.Far)
    End Sub
    '*******************************************************************************
    Public Sub C1_Verification3(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Text1 As String, ByVal Text2 As String, ByVal Text3 As String, ByVal Pass As Boolean)
        ' Rebuilds Table as a single row of four columns (30/20/30/20) with column 0 left blank.
        ' Text1 goes into column 1 in black, and Text2 and Text3 go into columns 2 and 3 coloured
        ' by Pass. The table is then rendered into Doc at once.
        C1_FillTable(Doc, Table, 1, "30%", "20%", "30%", "20%")
        C1_FillTableCell(Table, 0, 1, Text1, Font_Regular, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Near)
        C1_FillTableCell(Table, 0, 2, Text2, Font_Bold, IIf(Pass, Color.Blue, Color.Red), C1.C1PrintDocument.AlignHorzEnum.Far)
        C1_FillTableCell(Table, 0, 3, Text3, Font_Bold, IIf(Pass, Color.Blue, Color.Red), C1.C1PrintDocument.AlignHorzEnum.Far)
        Doc.RenderBlock(Table)
    End Sub
    '*******************************************************************************
    Public Sub C1_Verification4(ByVal Doc As C1.C1PrintDocument.C1PrintDocument, ByVal Table As C1.C1PrintDocument.RenderTable, ByVal Text As String, ByVal Pass As Boolean)
        ' Same four-column, one-row layout. Text goes into column 1 and the PASS/UNSATISFACTORY
        ' verdict into column 3, with columns 0 and 2 left blank, and the table is rendered
        ' immediately.
        C1_FillTable(Doc, Table, 1, "30%", "20%", "30%", "20%")
        C1_FillTableCell(Table, 0, 1, Text, Font_Regular, Color.Black, C1.C1PrintDocument.AlignHorzEnum.Near)
        C1_FillTableCell(Table, 0, 3, IIf(Pass, "PASS", "UNSATISFACTORY"), Font_Bold, IIf(Pass, Color.Blue, Color.Red), C1.C1PrintDocument.AlignHorzEnum.Far)
        Doc.RenderBlock(Table)
    End Sub

End Module
