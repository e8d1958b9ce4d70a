' Stand-in for the maker's GLib graph canvas, which can't be had here: x-y line charts (title, axes
' with ticks and labels, backgrounds, curves from the points added) laid out in a grid of cells.
Namespace GLib.GGraph
    Public Class GGraphCanvas
        Inherits Control
        Private ReadOnly items As New List(Of GGraphItem)
        Private rows As Integer = 1, cols As Integer = 1
        Public Property IsEnableZoom As Boolean
        Public Property IsShowContextMenu As Boolean

        Public Class GFill
            Private ReadOnly brush As Brush
            Private ReadOnly c1, c2 As Color
            Private ReadOnly angle As Single

            Public Sub New(brush As Brush)
                Me.brush = brush
            End Sub

            Public Sub New(color1 As Color, color2 As Color, angle As Single)
                c1 = color1 : c2 = color2 : Me.angle = angle
            End Sub

            Friend Sub Fill(g As Graphics, r As RectangleF)
                If r.Width <= 0 OrElse r.Height <= 0 Then Return
                If brush IsNot Nothing Then
                    g.FillRectangle(brush, r)
                Else
                    Using b As New LinearGradientBrush(r, c1, c2, angle)
                        g.FillRectangle(b, r)
                    End Using
                End If
            End Sub
        End Class

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public Function CreateGraphItem() As GGraphItem
            Return New GGraphItem()
        End Function

        Public Sub AddGraphItem(item As GGraphItem)
            items.Add(item)
            Invalidate()
        End Sub

        Public Sub SetLayout(rows As Integer, columns As Integer)
            Me.rows = Math.Max(rows, 1)
            cols = Math.Max(columns, 1)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim n = Math.Max(rows, (items.Count + cols - 1) \ cols)
            Dim w = ClientSize.Width / CSng(cols), h = ClientSize.Height / CSng(n)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            For i = 0 To items.Count - 1
                items(i).Draw(e.Graphics, New RectangleF((i Mod cols) * w, (i \ cols) * h, w, h))
            Next
        End Sub
    End Class

    Public Class GGraphItem
        Public Enum GGraphAxis
            xAxis
            yAxis
        End Enum

        Public Enum GSymbolShape
            None
        End Enum

        Public Class GAxisInfo
            Public Property Axis As GGraphAxis
            Public Property Text As String
            Public Property MinScale As Double = Double.NaN
            Public Property MaxScale As Double = Double.NaN
            Public Property IsMinorStepVisible As Boolean = True
        End Class

        Public Class GCurveInfo
            Public Property Data As Vector3() = {}
            Public Property Symbol As GSymbolShape
            Public Property CurveLineWidth As Integer = 1
        End Class

        Private ReadOnly curves As New List(Of GCurveInfo)
        Private xInfo As New GAxisInfo, yInfo As New GAxisInfo
        Private title As String, titleFont As Font, titleColor As Color, titleVisible As Boolean
        Public Property Backgorund As GGraphCanvas.GFill
        Public Property ChartBackgorund As GGraphCanvas.GFill
        ''' <summary>Cell width (inches) at which the title font is drawn at full size; smaller cells shrink it.</summary>
        Public Property GraphDimensionScale As Integer

        Public Sub SetTitleInfo(text As String, font As Font, color As Color, visible As Boolean)
            title = text : titleFont = font : titleColor = color : titleVisible = visible
        End Sub

        Public Sub SetAxisInfo(info As GAxisInfo)
            If info.Axis = GGraphAxis.xAxis Then xInfo = info Else yInfo = info
        End Sub

        Public Sub AddCurve(curve As GCurveInfo)
            curves.Add(curve)
        End Sub

        ' Axis range: the given limits, else the data (with zero) rounded out to the tick step.
        Private Shared Sub Range(info As GAxisInfo, values As IEnumerable(Of Double), ByRef lo As Double, ByRef hi As Double, ByRef stp As Double)
            lo = If(Double.IsNaN(info.MinScale), Math.Min(0, If(values.Any(), values.Min(), 0)), info.MinScale)
            hi = If(Double.IsNaN(info.MaxScale), Math.Max(0, If(values.Any(), values.Max(), 0)), info.MaxScale)
            If hi - lo < 0.000000001 Then hi = lo + 1
            Dim raw = (hi - lo) / 5, m = Math.Pow(10, Math.Floor(Math.Log10(raw))), f = raw / m
            stp = m * If(f < 1.5, 1, If(f < 3, 2, If(f < 7, 5, 10)))
            If Double.IsNaN(info.MinScale) Then lo = Math.Floor(lo / stp) * stp
            If Double.IsNaN(info.MaxScale) Then hi = Math.Ceiling(hi / stp) * stp
        End Sub

        Private Shared Function Finite(v As Vector3) As Boolean
            Return Not (Double.IsNaN(v.X) OrElse Double.IsNaN(v.Y) OrElse Double.IsInfinity(v.X) OrElse Double.IsInfinity(v.Y))
        End Function

        Friend Sub Draw(g As Graphics, cell As RectangleF)
            Backgorund?.Fill(g, cell)
            Dim top = cell.Top + 6
            If titleVisible AndAlso Not String.IsNullOrEmpty(title) AndAlso titleFont IsNot Nothing Then
                Dim k = If(GraphDimensionScale > 0, Math.Min(1.0F, cell.Width / (GraphDimensionScale * 96.0F)), 1.0F)
                Using f As New Font(titleFont.FontFamily, Math.Max(titleFont.Size * k, 6), titleFont.Style), b As New SolidBrush(titleColor)
                    Dim sz = g.MeasureString(title, f)
                    g.DrawString(title, f, b, cell.Left + (cell.Width - sz.Width) / 2, top)
                    top += sz.Height
                End Using
            End If
            Dim plot = RectangleF.FromLTRB(cell.Left + 60, top + 10, cell.Right - 15, cell.Bottom - 40)
            If plot.Width < 10 OrElse plot.Height < 10 Then Return
            ChartBackgorund?.Fill(g, plot)
            Dim pts = curves.SelectMany(Function(c) c.Data).Where(AddressOf Finite)
            Dim x0, x1, xs, y0, y1, ys As Double
            Range(xInfo, pts.Select(Function(p) p.X), x0, x1, xs)
            Range(yInfo, pts.Select(Function(p) p.Y), y0, y1, ys)
            Dim px = Function(v As Double) CSng(plot.Left + (v - x0) / (x1 - x0) * plot.Width)
            Dim py = Function(v As Double) CSng(plot.Bottom - (v - y0) / (y1 - y0) * plot.Height)
            Dim font = Control.DefaultFont
            Using grid As New Pen(Color.Gainsboro)
                For i = Math.Ceiling(x0 / xs - 0.000001) To Math.Floor(x1 / xs + 0.000001)
                    Dim x = px(i * xs), t = (i * xs).ToString("G6"), sz = g.MeasureString(t, font)
                    g.DrawLine(grid, x, plot.Top, x, plot.Bottom)
                    g.DrawString(t, font, Brushes.Black, x - sz.Width / 2, plot.Bottom + 3)
                Next
                For i = Math.Ceiling(y0 / ys - 0.000001) To Math.Floor(y1 / ys + 0.000001)
                    Dim y = py(i * ys), t = (i * ys).ToString("G6"), sz = g.MeasureString(t, font)
                    g.DrawLine(grid, plot.Left, y, plot.Right, y)
                    g.DrawString(t, font, Brushes.Black, plot.Left - sz.Width - 3, y - sz.Height / 2)
                Next
            End Using
            If y0 < 0 AndAlso y1 > 0 Then g.DrawLine(Pens.Gray, plot.Left, py(0), plot.Right, py(0))
            g.DrawRectangle(Pens.Black, plot.X, plot.Y, plot.Width, plot.Height)
            If xInfo.Text IsNot Nothing Then
                Dim sz = g.MeasureString(xInfo.Text, font)
                g.DrawString(xInfo.Text, font, Brushes.Black, plot.Left + (plot.Width - sz.Width) / 2, plot.Bottom + 20)
            End If
            If yInfo.Text IsNot Nothing Then g.DrawString(yInfo.Text, font, Brushes.Black, cell.Left + 4, plot.Top - 16)
            Dim colors = {Color.Blue, Color.Red, Color.Green}
            g.SetClip(plot)
            For i = 0 To curves.Count - 1
                Dim line = curves(i).Data.Where(AddressOf Finite).Select(Function(v) New PointF(px(v.X), py(v.Y))).ToArray()
                If line.Length > 1 Then
                    Using p As New Pen(colors(i Mod colors.Length), curves(i).CurveLineWidth)
                        g.DrawLines(p, line)
                    End Using
                End If
            Next
            g.ResetClip()
        End Sub
    End Class
End Namespace
