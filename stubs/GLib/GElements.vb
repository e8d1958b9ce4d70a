' Stand-in for the maker's GLib drawing elements, which can't be had here: layers, lines,
' polylines, rectangles and texts drawn with GDI+. All coordinate systems are taken as the same
' world units (Y down); the canvas fits them to the control.
Namespace GLib.GDrawing.GElement
    Public Enum GCoordinateSystem
        World
        Client
        FromControl
        ApplicationCoordinate
    End Enum

    Public MustInherit Class GElementBase
        Public Property Pen As Pen = Pens.Black
        Public Property Brush As Brush
        Public Property Visible As Boolean = True
        Public Property Pickable As Boolean = True
        Public Property Draggable As Boolean = True
        Protected Offset As PointF
        ' Bumped by every geometry change so the canvas knows to repaint.
        Friend Shared Version As Integer

        Protected Shared Sub Touch()
            Version += 1
        End Sub

        Friend MustOverride Sub Paint(g As Graphics)
        Friend MustOverride Function Bounds() As RectangleF

        Friend Overridable Function Hit(p As PointF, tol As Single) As Boolean
            Dim b = Bounds()
            b.Inflate(tol, tol)
            Return b.Contains(p)
        End Function

        ' Returns the element reported as picked; a composite also names the child that was hit.
        Friend Overridable Function Pick(p As PointF, tol As Single, ByRef child As GElementBase) As GElementBase
            If Not Visible OrElse Not Pickable Then Return Nothing
            Return If(Hit(New PointF(p.X - Offset.X, p.Y - Offset.Y), tol), Me, Nothing)
        End Function

        Friend Overridable Sub SelectChild(child As GElementBase)
        End Sub

        Friend Sub Draw(g As Graphics)
            If Not Visible Then Return
            Dim st = g.Save()
            g.TranslateTransform(Offset.X, Offset.Y)
            Paint(g)
            g.Restore(st)
        End Sub

        Public Function GetBounds(Optional cs As GCoordinateSystem = GCoordinateSystem.World) As RectangleF
            Dim b = Bounds()
            If b = RectangleF.Empty OrElse Single.IsNaN(b.Width + b.Height + b.X + b.Y) OrElse Single.IsInfinity(b.Width + b.Height + b.X + b.Y) Then Return RectangleF.Empty
            b.Offset(Offset)
            Return b
        End Function

        Public Sub OffsetTo(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            Offset = New PointF(CSng(x), CSng(y))
            Touch()
        End Sub

        Public Sub OffsetBy(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            OffsetTo(Offset.X + x, Offset.Y + y)
        End Sub

        Friend Shared Function Union(a As RectangleF, b As RectangleF) As RectangleF
            If a = RectangleF.Empty Then Return b
            If b = RectangleF.Empty Then Return a
            Return RectangleF.Union(a, b)
        End Function

        Friend Shared Function BoundsOf(pts As IEnumerable(Of PointF)) As RectangleF
            If Not pts.Any() Then Return RectangleF.Empty
            Return RectangleF.FromLTRB(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y))
        End Function

        ' Filled arrow head whose tip is at tip, pointing away from from.
        Friend Shared Sub Arrow(g As Graphics, tip As PointF, from As PointF, len As Single, color As Color)
            Dim dx = tip.X - from.X, dy = tip.Y - from.Y, l = CSng(Math.Sqrt(dx * dx + dy * dy))
            If l = 0 Then Return
            dx /= l : dy /= l
            Dim bx = tip.X - dx * len, by = tip.Y - dy * len, w = len / 3
            Using b As New SolidBrush(color)
                g.FillPolygon(b, {tip, New PointF(bx - dy * w, by + dx * w), New PointF(bx + dy * w, by - dx * w)})
            End Using
        End Sub
    End Class

    Public Class GLayer
        Inherits GElementBase
        Private ReadOnly items As New List(Of GElementBase)

        Public ReadOnly Property Children As GElementBase()
            Get
                Return items.ToArray()
            End Get
        End Property

        Public Sub AddChild(e As GElementBase)
            items.Add(e)
            Touch()
        End Sub

        Public Sub AddChild(index As Integer, e As GElementBase)
            items.Insert(Math.Min(index, items.Count), e)
            Touch()
        End Sub

        Public Sub RemoveChild(e As GElementBase)
            items.Remove(e)
            Touch()
        End Sub

        Public Sub RemoveAllChildren()
            items.Clear()
            Touch()
        End Sub

        Public Sub SetOrigin(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            OffsetTo(x, y)
        End Sub

        Friend Overrides Sub Paint(g As Graphics)
            For Each e In items
                e.Draw(g)
            Next
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Dim b = RectangleF.Empty
            For Each e In items
                b = Union(b, e.GetBounds())
            Next
            Return b
        End Function

        Friend Overrides Function Pick(p As PointF, tol As Single, ByRef child As GElementBase) As GElementBase
            If Not Visible Then Return Nothing
            Dim q As New PointF(p.X - Offset.X, p.Y - Offset.Y)
            For i = items.Count - 1 To 0 Step -1
                Dim r = items(i).Pick(q, tol, child)
                If r IsNot Nothing Then Return r
            Next
            Return Nothing
        End Function
    End Class

    Public Class GLine
        Inherits GElementBase
        Private p1, p2 As PointF

        Public Shared Function CreateLine() As GLine
            Return New GLine()
        End Function

        Public Sub SetStartPoint(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            p1 = New PointF(CSng(x), CSng(y))
            Touch()
        End Sub

        Public Sub SetEndPoint(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            p2 = New PointF(CSng(x), CSng(y))
            Touch()
        End Sub

        Friend Overrides Sub Paint(g As Graphics)
            If Pen IsNot Nothing Then g.DrawLine(Pen, p1, p2)
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return BoundsOf({p1, p2})
        End Function
    End Class

    Public Class GPolyline
        Inherits GElementBase
        Private ReadOnly figures As New List(Of PointF())
        Public Property Closed As Boolean

        Public Shared Function CreatePolyline() As GPolyline
            Return New GPolyline()
        End Function

        Public Sub AddPoints(points As PointF(), Optional startIndex As Integer = 0, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            figures.Add(points.Skip(startIndex).ToArray())
            Touch()
        End Sub

        Public Sub AddLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            AddPoints({New PointF(CSng(x1), CSng(y1)), New PointF(CSng(x2), CSng(y2))})
        End Sub

        Public Sub Update()
            Touch()
        End Sub

        Friend Overrides Sub Paint(g As Graphics)
            Using path As New GraphicsPath()
                For Each f In figures.Where(Function(a) a.Length > 1)
                    path.StartFigure()
                    path.AddLines(f)
                    If Closed Then path.CloseFigure()
                Next
                If Closed AndAlso Brush IsNot Nothing Then g.FillPath(Brush, path)
                If Pen IsNot Nothing Then g.DrawPath(Pen, path)
            End Using
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return BoundsOf(figures.SelectMany(Function(f) f))
        End Function
    End Class

    Public Class GRectangle
        Inherits GElementBase
        Private rect As RectangleF
        Public Property IsFilledArea As Boolean = True

        Public Shared Function CreateRectangle() As GRectangle
            Return New GRectangle()
        End Function

        Public Sub SetData(x As Double, y As Double, width As Double, height As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            rect = RectangleF.FromLTRB(CSng(Math.Min(x, x + width)), CSng(Math.Min(y, y + height)), CSng(Math.Max(x, x + width)), CSng(Math.Max(y, y + height)))
            Touch()
        End Sub

        Friend Overrides Sub Paint(g As Graphics)
            If GetBounds() = RectangleF.Empty Then Return
            If IsFilledArea AndAlso Brush IsNot Nothing Then g.FillRectangle(Brush, rect)
            If Pen IsNot Nothing Then g.DrawRectangle(Pen, rect.X, rect.Y, rect.Width, rect.Height)
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return rect
        End Function
    End Class

    Public Class GText
        Inherits GElementBase
        Private Shared ReadOnly measure As Graphics = Graphics.FromImage(New Bitmap(1, 1))
        Private center As PointF
        Public Property Text As String = ""
        Public Property Font As Font = Control.DefaultFont
        Public Property TextBrush As Brush = Brushes.Black

        Public Sub New()
            Pen = Nothing
        End Sub

        Public Shared Function CreateText() As GText
            Return New GText()
        End Function

        Public Sub SetCenter(x As Double, y As Double, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            center = New PointF(CSng(x), CSng(y))
            Touch()
        End Sub

        ''' <summary>Text width in world units (the font size is taken as world units).</summary>
        Public ReadOnly Property Width As Single
            Get
                Return Bounds().Width
            End Get
        End Property

        Friend Overrides Sub Paint(g As Graphics)
            Dim r = Bounds()
            If Brush IsNot Nothing Then g.FillRectangle(Brush, r)
            If Pen IsNot Nothing Then g.DrawRectangle(Pen, r.X, r.Y, r.Width, r.Height)
            If Not String.IsNullOrEmpty(Text) Then g.DrawString(Text, Font, TextBrush, r.Location)
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Dim s = If(String.IsNullOrEmpty(Text), SizeF.Empty, measure.MeasureString(Text, Font))
            Return New RectangleF(center.X - s.Width / 2, center.Y - s.Height / 2, s.Width, s.Height)
        End Function
    End Class
End Namespace
