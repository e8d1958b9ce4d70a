' Stand-in for the ComponentOne C1PrintDocument library (classic C1.C1PrintDocument API), which can't be had here:
' the document, text blocks and tables the report code renders. Each block is laid out on A4 pages (in points)
' when it is rendered, so a table that is changed and rendered again keeps its earlier output. The page header
' and footer are laid out when a page is drawn, which fills in [@@PageNo@@] and [@@PageCount@@].
' For a preview or a print: Pages.Count, PageSize, RenderPage(Graphics, index) and Text.
Namespace C1.C1PrintDocument

    Public Class RenderObject
        Public ReadOnly Property Style As New Style
    End Class

    Public Class RenderText
        Inherits RenderObject
        Public Property Text As String = ""
    End Class

    Public Class RenderTable
        Inherits RenderObject
        Public ReadOnly Property StyleTableCell As New Style
        Public ReadOnly Property Columns As New TableItems(Of TableColumn)
        Public ReadOnly Property Header As New TableSection
        Public ReadOnly Property Body As New TableSection
        Public ReadOnly Property Footer As New TableSection
        Friend ReadOnly Width As New Unit With {.Value = 100, .Type = UnitTypeEnum.Percent}

        Public Sub New(doc As C1PrintDocument)
        End Sub

        Public WriteOnly Property WidthStr As String
            Set(v As String)
                Width.UnitValue = v
            End Set
        End Property
    End Class

    ' Column and row lists of a table.
    Public Class TableItems(Of T As New)
        Private ReadOnly L As New List(Of T)

        Default Public ReadOnly Property Item(i As Integer) As T
            Get
                Return L(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        Public Function Add() As Integer
            L.Add(New T)
            Return L.Count - 1
        End Function

        Public Sub AddSome(n As Integer)
            For i = 1 To n
                Add()
            Next
        End Sub

        Public Sub Clear()
            L.Clear()
        End Sub

        Public Function GetEnumerator() As List(Of T).Enumerator
            Return L.GetEnumerator()
        End Function
    End Class

    ' A column without WidthStr shares the width the others leave.
    Public Class TableColumn
        Public ReadOnly Property WidthUnit As New Unit
        Public ReadOnly Property Style As New Style

        Public WriteOnly Property WidthStr As String
            Set(v As String)
                WidthUnit.UnitValue = v
            End Set
        End Property
    End Class

    ' HeightUnit is a minimum: a row always grows to fit its text.
    Public Class TableRow
        Public Property AutoHeight As Boolean = True
        Public ReadOnly Property HeightUnit As New Unit
        Public ReadOnly Property Style As New Style
        Friend ReadOnly Cells As New Dictionary(Of Integer, TableCell)
    End Class

    Public Class TableCell
        Public ReadOnly Property RenderText As New RenderText
        Public Property SpanRows As Integer = 1
        Public Property SpanColumns As Integer = 1
    End Class

    Public Class TableSection
        Public ReadOnly Property Rows As New TableItems(Of TableRow)
        Public ReadOnly Property Style As New Style

        ' Adds rows up to the one asked for.
        Public Function Cell(row As Integer, col As Integer) As TableCell
            Do While Rows.Count <= row
                Rows.Add()
            Loop
            Dim cells = Rows(row).Cells
            If Not cells.ContainsKey(col) Then cells(col) = New TableCell
            Return cells(col)
        End Function
    End Class

    Public Class PageSettings
        ' Hundredths of an inch.
        Public ReadOnly Property Margins As New Printing.Margins(100, 100, 100, 100)
    End Class

    Public Class PageBand
        Public Property RenderObject As RenderObject
    End Class

    Public Class Page
        Friend ReadOnly Marks As New List(Of Mark)
    End Class

    ' A text drawn in R, else a line from R's top left to its bottom right (W > 0), else a filled R.
    Friend Class Mark
        Public R As RectangleF, Text As String, Font As Font, Color As Color, W As Single, H, V As StringAlignment

        Function Moved(dx As Single, dy As Single) As Mark
            Dim m = DirectCast(MemberwiseClone(), Mark)
            m.R.Offset(dx, dy)
            Return m
        End Function
    End Class

    ' A slice of a block that is never split across pages (a text block, or table rows bound by row spans).
    Friend Class Chunk
        Public H As Single
        Public ReadOnly M As New List(Of Mark)
    End Class

    Friend Class TableLayout
        Public T As RenderTable, X() As Single, Head, Foot As Chunk, Body As List(Of Chunk)
    End Class

    Public Class C1PrintDocument
        Public ReadOnly Property Style As New Style
        Public ReadOnly Property PageSettings As New PageSettings
        Public ReadOnly Property PageHeader As New PageBand
        Public ReadOnly Property PageFooter As New PageBand
        Public ReadOnly Property Pages As New List(Of Page)
        ' A4 in points.
        Public ReadOnly Property PageSize As New SizeF(595.3F, 841.9F)

        Private ReadOnly _text As New System.Text.StringBuilder
        Private _y, _top, _bottom As Single
        Private Shared ReadOnly G As Graphics = MeasureGraphics()
        Private Shared ReadOnly Fmt As New StringFormat
        Private Shared ReadOnly DefFont As New Font("Arial", 9)
        Private Shared ReadOnly Fonts As New Dictionary(Of Font, Font)

        ' Text is measured in point units, as wide as Mono prints it (its screen drawing is narrower), so it is
        ' not wider when drawn.
        Private Shared Function MeasureGraphics() As Graphics
            Dim g = Graphics.FromImage(New Bitmap(1, 1))
            g.PageUnit = GraphicsUnit.Point
            Return g
        End Function

        ' Drawing is done in pixel units scaled to points, so fonts are remade with their point size in pixel units
        ' (point page units misplace text on Mono).
        Private Shared Function PtFont(f As Font) As Font
            Dim r As Font = Nothing
            If Not Fonts.TryGetValue(f, r) Then
                r = New Font(f.FontFamily, f.SizeInPoints, f.Style, GraphicsUnit.Pixel)
                Fonts(f) = r
            End If
            Return r
        End Function

        ' The plain text of the body blocks, one line per text block or table row (cells tab-separated).
        Public ReadOnly Property Text As String
            Get
                Return _text.ToString()
            End Get
        End Property

        Private ReadOnly Property Left As Single
            Get
                Return PageSettings.Margins.Left * 0.72F
            End Get
        End Property

        Private ReadOnly Property BodyWidth As Single
            Get
                Return PageSize.Width - (PageSettings.Margins.Left + PageSettings.Margins.Right) * 0.72F
            End Get
        End Property

        Public Sub RenderBlockText(text As String, font As Font, color As Color, align As AlignHorzEnum)
            Dim c As New Chunk
            Dim f = PtFont(If(font, If(Style.Font, DefFont)))
            c.H = Measure(text, f, BodyWidth)
            c.M.Add(New Mark With {.R = New RectangleF(0, 0, BodyWidth, c.H), .Text = text, .Font = f, .Color = color, .H = HAlign(align)})
            If Pages.Count = 0 Then StartPage()
            _y += Style.Spacing.Top
            Fit(c.H)
            Put(c, Left)
            _y += Style.Spacing.Bottom
            _text.AppendLine(text)
        End Sub

        ' Rows go on as many pages as they need; the table's header rows are repeated on each.
        Public Sub RenderBlock(ro As RenderObject)
            Dim t = TryCast(ro, RenderTable)
            If t Is Nothing Then Return
            If Pages.Count = 0 Then StartPage()
            Dim lay = LayTable(t, BodyWidth), x = Left, n = lay.Body.Count
            Dim segTop, bodyTop, bodyEnd As Single, open = False
            _y += Style.Spacing.Top + t.Style.Spacing.Top
            For i = 0 To n
                Dim c = If(i < n, lay.Body(i), lay.Foot)
                If open AndAlso _y + c.H > _bottom AndAlso bodyEnd > bodyTop Then
                    Frames(Pages.Last.Marks, lay, x, segTop, bodyTop, bodyEnd, _y)
                    StartPage()
                    open = False
                End If
                If Not open Then
                    Fit(lay.Head.H + c.H)
                    segTop = _y
                    Put(lay.Head, x)
                    bodyTop = _y : bodyEnd = _y : open = True
                End If
                Put(c, x)
                If i < n Then bodyEnd = _y
            Next
            Frames(Pages.Last.Marks, lay, x, segTop, bodyTop, bodyEnd, _y)
            _y += Style.Spacing.Bottom + t.Style.Spacing.Bottom
            For Each sec In {t.Header, t.Body, t.Footer}
                For Each r In sec.Rows
                    Dim line = String.Join(vbTab, From k In r.Cells.Keys Order By k Let txt = r.Cells(k).RenderText.Text Where txt <> "" Select txt)
                    If line <> "" Then _text.AppendLine(line)
                Next
            Next
        End Sub

        ' Does nothing on a page with nothing on it yet.
        Public Sub NewPage()
            If Pages.Count > 0 AndAlso _y > _top Then StartPage()
        End Sub

        ' Draws page index (0-based) with header and footer, one unit a point, from g's current origin onto a
        ' background the caller has painted; a transform already on g (zoom, scroll) applies on top.
        ' A printer's page (print) is drawn in point units, in which Mono's printing places text right.
        Public Sub RenderPage(g As Graphics, index As Integer, Optional print As Boolean = False)
            Dim state = g.Save()
            If print Then
                g.PageUnit = GraphicsUnit.Point
            Else
                g.PageUnit = GraphicsUnit.Pixel
                g.ScaleTransform(g.DpiX / 72, g.DpiY / 72)
            End If
            Dim hh, fh As Single
            Dim head = Band(PageHeader, hh), foot = Band(PageFooter, fh)
            Draw(g, head, Left, PageSettings.Margins.Top * 0.72F, index)
            Draw(g, Pages(index).Marks, 0, 0, index)
            Draw(g, foot, Left, PageSize.Height - PageSettings.Margins.Bottom * 0.72F - fh, index)
            g.Restore(state)
        End Sub

        Private Sub Draw(g As Graphics, marks As List(Of Mark), dx As Single, dy As Single, index As Integer)
            For Each k In marks
                Dim r = k.R
                r.Offset(dx, dy)
                If k.Text IsNot Nothing Then
                    Using b As New SolidBrush(k.Color), f As New StringFormat(StringFormatFlags.NoClip) With {.Alignment = k.H, .LineAlignment = k.V}
                        g.DrawString(k.Text.Replace("[@@PageNo@@]", CStr(index + 1)).Replace("[@@PageCount@@]", CStr(Pages.Count)), k.Font, b, r, f)
                    End Using
                ElseIf k.W > 0 Then
                    Using p As New Pen(k.Color, k.W)
                        g.DrawLine(p, r.Left, r.Top, r.Right, r.Bottom)
                    End Using
                Else
                    Using b As New SolidBrush(k.Color)
                        g.FillRectangle(b, r)
                    End Using
                End If
            Next
        End Sub

        Private Sub StartPage()
            Pages.Add(New Page)
            Dim h As Single
            Band(PageHeader, h)
            _top = PageSettings.Margins.Top * 0.72F + h
            Band(PageFooter, h)
            _bottom = PageSize.Height - PageSettings.Margins.Bottom * 0.72F - h
            _y = _top
        End Sub

        ' Starts a new page when h does not fit below what is already on this one.
        Private Sub Fit(h As Single)
            If _y + h > _bottom AndAlso _y > _top Then StartPage()
        End Sub

        Private Sub Put(c As Chunk, x As Single)
            For Each m In c.M
                Pages.Last.Marks.Add(m.Moved(x, _y))
            Next
            _y += c.H
        End Sub

        ' The header or footer table laid out whole at (0, 0); h is its height.
        Private Function Band(b As PageBand, ByRef h As Single) As List(Of Mark)
            Dim m As New List(Of Mark)
            h = 0
            Dim t = TryCast(b.RenderObject, RenderTable)
            If t Is Nothing Then Return m
            Dim lay = LayTable(t, BodyWidth), all = Stack({lay.Head}.Concat(lay.Body).Concat({lay.Foot}).ToList(), 0)
            h = all.H
            Frames(all.M, lay, 0, 0, lay.Head.H, h - lay.Foot.H, h)
            Return all.M
        End Function

        ' Table borders round the part of a table on one page, body and column borders round its body rows.
        Private Shared Sub Frames(m As List(Of Mark), lay As TableLayout, x As Single, top As Single, bodyTop As Single, bodyEnd As Single, bottom As Single)
            Dim w = lay.X.Last()
            Frame(m, New RectangleF(x, top, w, bottom - top), lay.T.Style.Borders)
            Frame(m, New RectangleF(x, bodyTop, w, bodyEnd - bodyTop), lay.T.Body.Style.Borders)
            For c = 0 To lay.X.Length - 2
                Frame(m, New RectangleF(x + lay.X(c), bodyTop, lay.X(c + 1) - lay.X(c), bodyEnd - bodyTop), lay.T.Columns(c).Style.Borders)
            Next
        End Sub

        Private Shared Sub Frame(m As List(Of Mark), r As RectangleF, b As Borders)
            Line(m, b.Left, r.Left, r.Top, r.Left, r.Bottom)
            Line(m, b.Top, r.Left, r.Top, r.Right, r.Top)
            Line(m, b.Right, r.Right, r.Top, r.Right, r.Bottom)
            Line(m, b.Bottom, r.Left, r.Bottom, r.Right, r.Bottom)
        End Sub

        Private Shared Sub Line(m As List(Of Mark), l As LineDef, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
            If Not l.Empty Then m.Add(New Mark With {.R = RectangleF.FromLTRB(x1, y1, x2, y2), .W = l.WidthPt, .Color = Color.Black})
        End Sub

        Private Shared Function Measure(s As String, f As Font, w As Single) As Single
            Return G.MeasureString(s, f, New SizeF(Math.Max(w, 1), 100000), Fmt).Height
        End Function

        Private Shared Function HAlign(a As AlignHorzEnum) As StringAlignment
            Return If(a = AlignHorzEnum.Center, StringAlignment.Center, If(a = AlignHorzEnum.Far, StringAlignment.Far, StringAlignment.Near))
        End Function

        ' Column edges from the widths (scaled down when they add up to more than the table), then the sections.
        Private Function LayTable(t As RenderTable, avail As Single) As TableLayout
            Dim w = t.Width.Pt(avail), n = t.Columns.Count
            Dim cw(n - 1) As Single, fixedSum = 0F, free = 0
            For c = 0 To n - 1
                If t.Columns(c).WidthUnit.IsSet Then cw(c) = t.Columns(c).WidthUnit.Pt(w) : fixedSum += cw(c) Else free += 1
            Next
            For c = 0 To n - 1
                If Not t.Columns(c).WidthUnit.IsSet Then cw(c) = Math.Max(0, w - fixedSum) / free
            Next
            Dim k = If(cw.Sum() > w, w / cw.Sum(), 1)
            Dim lay As New TableLayout With {.T = t}
            ReDim lay.X(n)
            For c = 0 To n - 1
                lay.X(c + 1) = lay.X(c) + cw(c) * k
            Next
            lay.Head = Stack(Section(t, t.Header, lay.X), t.Header.Style.Spacing.Top)
            lay.Body = Section(t, t.Body, lay.X)
            lay.Foot = Stack(Section(t, t.Footer, lay.X), 0)
            Return lay
        End Function

        Private Shared Function Stack(cs As List(Of Chunk), space As Single) As Chunk
            Dim j As New Chunk With {.H = If(cs.Count > 0, space, 0)}
            For Each c In cs
                j.M.AddRange(c.M.Select(Function(k) k.Moved(0, j.H)))
                j.H += c.H
            Next
            Return j
        End Function

        ' One chunk per run of rows that row spans tie together.
        Private Function Section(t As RenderTable, sec As TableSection, X() As Single) As List(Of Chunk)
            Dim rows = sec.Rows, n = rows.Count, nc = X.Length - 1, cs = t.StyleTableCell
            Dim pad = If(cs.Padding, New UnitRectangle(0, 0, 0, 0, UnitTypeEnum.Point))
            Dim baseFont = PtFont(If(cs.Font, If(Style.Font, DefFont)))
            Dim h(n - 1) As Single, reach(n - 1) As Integer, used(n, nc) As Boolean
            Dim cells As New List(Of (r As Integer, c As Integer, sr As Integer, sc As Integer, cell As TableCell, th As Single))
            For r = 0 To n - 1
                If rows(r).HeightUnit.IsSet Then h(r) = rows(r).HeightUnit.Pt(0)
                reach(r) = r
                For c = 0 To nc - 1
                    If used(r, c) Then Continue For
                    Dim cell As TableCell = Nothing, sr = 1, sc = 1, th = 0F
                    If rows(r).Cells.TryGetValue(c, cell) Then
                        sr = Math.Max(1, Math.Min(cell.SpanRows, n - r))
                        sc = Math.Max(1, Math.Min(cell.SpanColumns, nc - c))
                        Dim st = cell.RenderText.Style
                        If cell.RenderText.Text <> "" Then th = Measure(cell.RenderText.Text, If(st.Font Is Nothing, baseFont, PtFont(st.Font)), X(c + sc) - X(c) - pad.L - pad.R) + pad.T + pad.B + st.Spacing.Top + st.Spacing.Bottom
                    End If
                    For i = r To r + sr - 1
                        For j = c To c + sc - 1
                            used(i, j) = True
                        Next
                    Next
                    If sr = 1 Then h(r) = Math.Max(h(r), th)
                    reach(r) = Math.Max(reach(r), r + sr - 1)
                    cells.Add((r, c, sr, sc, cell, th))
                Next
                ' A row with no cells made in it takes no room (the reports add more rows than they fill).
                If h(r) = 0 AndAlso rows(r).Cells.Count > 0 Then h(r) = Measure("X", baseFont, 1000) + pad.T + pad.B
            Next
            For Each a In cells.Where(Function(q) q.sr > 1)
                Dim sum = h.Skip(a.r).Take(a.sr).Sum()
                If a.th > sum Then h(a.r + a.sr - 1) += a.th - sum
            Next

            Dim chunks As New List(Of Chunk), top(n) As Single
            For r = 0 To n - 1
                top(r + 1) = top(r) + h(r)
            Next
            Dim s = 0
            Do While s < n
                Dim e = reach(s), k = s
                Do While k <= e
                    e = Math.Max(e, reach(k)) : k += 1
                Loop
                Dim ch As New Chunk With {.H = top(e + 1) - top(s)}
                For r = s To e
                    If Not rows(r).Style.BackColor.IsEmpty Then ch.M.Add(New Mark With {.R = New RectangleF(0, top(r) - top(s), X(nc), h(r)), .Color = rows(r).Style.BackColor})
                Next
                For Each a In cells.Where(Function(q) q.r >= s AndAlso q.r <= e)
                    Dim y0 = top(a.r) - top(s), y1 = top(a.r + a.sr) - top(s), x0 = X(a.c), x1 = X(a.c + a.sc)
                    If a.cell IsNot Nothing AndAlso a.cell.RenderText.Text <> "" Then
                        Dim st = a.cell.RenderText.Style
                        Dim col = If(Not st.TextColor.IsEmpty, st.TextColor, If(cs.TextColor.IsEmpty, Color.Black, cs.TextColor))
                        ch.M.Add(New Mark With {.R = RectangleF.FromLTRB(x0 + pad.L, y0 + pad.T + st.Spacing.Top, x1 - pad.R, y1 - pad.B - st.Spacing.Bottom),
                            .Text = a.cell.RenderText.Text, .Font = If(st.Font Is Nothing, baseFont, PtFont(st.Font)), .Color = col, .H = HAlign(st.TextAlignHorz),
                            .V = If(st.TextAlignVert = AlignVertEnum.Bottom, StringAlignment.Far, StringAlignment.Near)})
                    End If
                    If a.c + a.sc < nc Then Line(ch.M, cs.BorderTableVert, x1, y0, x1, y1)
                    If a.r + a.sr < n Then Line(ch.M, cs.BorderTableHorz, x0, y1, x1, y1)
                Next
                For r = s To e
                    Frame(ch.M, New RectangleF(0, top(r) - top(s), X(nc), h(r)), rows(r).Style.Borders)
                Next
                chunks.Add(ch)
                s = e + 1
            Loop
            Return chunks
        End Function
    End Class

End Namespace
