' Stand-in for the maker's Sci.Graphics structural drawing elements, which can't be had here: a
' composite deck slab (concrete, deck profile, mesh, studs, bars), an I-shaped support section and
' linear / leader dimensions, drawn with GDI+ on the GLib canvas (world units, Y down).
Imports GLib.GDrawing.GElement
Imports Gdi = System.Drawing

Namespace Sci.Graphics
    Public Class SciGDeckProfile
        Inherits GElementBase
        Friend Path As GraphicsPath

        Public Sub SetPath(p As GraphicsPath)
            Path = p
            Touch()
        End Sub

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            If Path IsNot Nothing AndAlso Pen IsNot Nothing Then g.DrawPath(Pen, Path)
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return If(Path Is Nothing OrElse Path.PointCount = 0, RectangleF.Empty, Path.GetBounds())
        End Function
    End Class

    ''' <summary>All studs of a slab: each location is the stud's base; the head is on top.</summary>
    Public Class SciGStud
        Inherits GElementBase
        Public Property Diameter As Double
        Public Property HeadDiameter As Double
        Public Property HeadThk As Double
        Public Property TotalDepth As Double
        Friend Locations As New List(Of GLib.Vector3)

        Public Sub New()
            Brush = Brushes.Black
        End Sub

        Private Iterator Function Parts() As IEnumerable(Of RectangleF)
            For Each v In Locations
                Yield New RectangleF(CSng(v.X - HeadDiameter / 2), CSng(v.Y - TotalDepth), CSng(HeadDiameter), CSng(HeadThk))
                Yield New RectangleF(CSng(v.X - Diameter / 2), CSng(v.Y - TotalDepth + HeadThk), CSng(Diameter), CSng(TotalDepth - HeadThk))
            Next
        End Function

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            For Each r In Parts()
                If Brush IsNot Nothing Then g.FillRectangle(Brush, r)
                If Pen IsNot Nothing Then g.DrawRectangle(Pen, r.X, r.Y, r.Width, r.Height)
            Next
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return Parts().Aggregate(RectangleF.Empty, Function(a, b) Union(a, b))
        End Function

        Friend Overrides Function Hit(p As PointF, tol As Single) As Boolean
            Return Parts().Any(Function(r) RectangleF.Inflate(r, tol, tol).Contains(p))
        End Function
    End Class

    ''' <summary>
    ''' Deck slab section, Y down from the slab top: concrete down to the deck profile (placed
    ''' DeckOffset lower), mesh MeshOffset below the top, studs and bars at their locations. Picking
    ''' reports the slab itself and names the bar, stud or mesh hit in SelectedChildElement.
    ''' </summary>
    Public Class SciGDeckSlab
        Inherits GElementBase
        Private ReadOnly bars As SciGSlabBar
        Private ReadOnly extras As New List(Of GElementBase)
        Public Property SlabLength As Double
        Public Property TotalDepth As Double
        Public Property DeckOffset As Double
        Public Property MeshOffset As Double
        Public Property BarDiameter As Double
        Public Property HatchBrush As HatchBrush
        Public Property ChildrenPickable As Boolean
        Public Property Deck As New SciGDeckProfile
        Public ReadOnly Property Mesh As GMesh
        Public ReadOnly Property StudInfo As New SciGStud
        Public ReadOnly Property TopSlabLine As New GSlabLine
        Public ReadOnly Property BarLocations As New List(Of GLib.Vector3)
        Public ReadOnly Property StudLocations As New List(Of GLib.Vector3)
        Public ReadOnly Property SelectedChildElement As GElementBase

        Public Sub New()
            Mesh = New GMesh(Me)
            bars = New SciGSlabBar(Me)
            StudInfo.Locations = StudLocations
        End Sub

        Public Sub AddChild(e As GElementBase)
            extras.Add(e)
            Touch()
        End Sub

        Public Sub UpdateGeometry()
            Touch()
        End Sub

        ' Top edge, then the lowest deck line under each x going back (the concrete reaches down to
        ' it), or the slab bottom where the deck has no line.
        Private Function Outline() As PointF()
            Dim segs As New List(Of PointF())
            If Deck IsNot Nothing AndAlso Deck.Path IsNot Nothing AndAlso Deck.Path.PointCount > 0 Then
                Using p = CType(Deck.Path.Clone(), GraphicsPath)
                    p.Flatten()
                    Dim pts = p.PathPoints, types = p.PathTypes
                    For i = 1 To pts.Length - 1
                        If (types(i) And 7) <> 0 AndAlso pts(i).X <> pts(i - 1).X Then segs.Add({pts(i - 1), pts(i)})
                    Next
                End Using
            End If
            Dim len = CSng(SlabLength), off = CSng(DeckOffset)
            Dim res As New List(Of PointF) From {New PointF(0, 0), New PointF(len, 0)}
            For k = 200 To 0 Step -1
                Dim x = len * k / 200, y = Single.MinValue
                For Each s In segs.Where(Function(a) (a(0).X - x) * (a(1).X - x) <= 0)
                    y = Math.Max(y, s(0).Y + (s(1).Y - s(0).Y) * (x - s(0).X) / (s(1).X - s(0).X) + off)
                Next
                res.Add(New PointF(x, If(y = Single.MinValue, CSng(TotalDepth), y)))
            Next
            Return res.ToArray()
        End Function

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            Dim o = Outline()
            If Brush IsNot Nothing Then g.FillPolygon(Brush, o)
            If HatchBrush IsNot Nothing Then g.FillPolygon(HatchBrush, o)
            If Pen IsNot Nothing Then
                g.DrawLine(Pen, o(0), o(o.Length - 1))
                g.DrawLine(Pen, o(1), o(2))
            End If
            TopSlabLine.Draw(g)
            If Deck IsNot Nothing Then
                Dim st = g.Save()
                g.TranslateTransform(0, CSng(DeckOffset))
                Deck.Draw(g)
                g.Restore(st)
            End If
            For Each c In New GElementBase() {Mesh, StudInfo, bars}.Concat(extras)
                c.Draw(g)
            Next
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Dim b = New RectangleF(0, 0, CSng(SlabLength), CSng(TotalDepth))
            If Deck IsNot Nothing Then
                Dim d = Deck.GetBounds()
                If d <> RectangleF.Empty Then d.Offset(0, CSng(DeckOffset))
                b = Union(b, d)
            End If
            Return New GElementBase() {StudInfo}.Concat(extras).Aggregate(b, Function(a, e) Union(a, e.GetBounds()))
        End Function

        Friend Overrides Function Pick(p As PointF, tol As Single, ByRef child As GElementBase) As GElementBase
            If Not (Visible AndAlso Pickable AndAlso ChildrenPickable) Then Return Nothing
            Dim q As New PointF(p.X - Offset.X, p.Y - Offset.Y)
            For Each c In New GElementBase() {bars, StudInfo, Mesh}
                If c.Pick(q, tol, Nothing) IsNot Nothing Then
                    child = c
                    Return Me
                End If
            Next
            Return Nothing
        End Function

        Friend Overrides Sub SelectChild(child As GElementBase)
            _SelectedChildElement = child
        End Sub

        Public Class GSlabLine
            Inherits GElementBase
            Public Property Width As Double

            Friend Overrides Sub Paint(g As Gdi.Graphics)
                If Pen IsNot Nothing Then g.DrawLine(Pen, 0, 0, CSng(Width), 0)
            End Sub

            Friend Overrides Function Bounds() As RectangleF
                Return New RectangleF(0, 0, CSng(Width), 0)
            End Function
        End Class

        ''' <summary>Mesh seen in section: a bar along the slab and dots for the cross bars.</summary>
        Public Class GMesh
            Inherits GElementBase
            Private ReadOnly slab As SciGDeckSlab
            Public Property BarDiameter As Double
            Public Property BarSpacing As Double
            Public Property DoubleMesh As Boolean
            Public Property MeshLength As Double

            Friend Sub New(owner As SciGDeckSlab)
                slab = owner
                Brush = Brushes.Black
            End Sub

            Friend Overrides Sub Paint(g As Gdi.Graphics)
                Dim d = CSng(BarDiameter)
                For layer = 0 To If(DoubleMesh, 1, 0)
                    Dim y = CSng(slab.MeshOffset) + layer * 2 * d
                    If Brush IsNot Nothing AndAlso BarSpacing > 0 Then
                        For x = BarSpacing / 2 To MeshLength Step BarSpacing
                            g.FillEllipse(Brush, CSng(x) - d / 2, y, d, d)
                        Next
                    End If
                    If Pen IsNot Nothing Then g.DrawLine(Pen, 0, y + d * 1.5F, CSng(MeshLength), y + d * 1.5F)
                Next
            End Sub

            Friend Overrides Function Bounds() As RectangleF
                Return New RectangleF(0, CSng(slab.MeshOffset), CSng(MeshLength), CSng(BarDiameter * If(DoubleMesh, 4, 2)))
            End Function
        End Class

        ''' <summary>All bars of a slab, as circles of the slab's BarDiameter at BarLocations.</summary>
        Public Class SciGSlabBar
            Inherits GElementBase
            Private ReadOnly slab As SciGDeckSlab

            Friend Sub New(owner As SciGDeckSlab)
                slab = owner
                Brush = Brushes.Black
            End Sub

            Private Function Circles() As IEnumerable(Of RectangleF)
                Dim d = CSng(slab.BarDiameter)
                If d <= 0 Then Return Enumerable.Empty(Of RectangleF)()
                Return slab.BarLocations.Select(Function(v) New RectangleF(CSng(v.X) - d / 2, CSng(v.Y) - d / 2, d, d))
            End Function

            Friend Overrides Sub Paint(g As Gdi.Graphics)
                For Each r In Circles()
                    If Brush IsNot Nothing Then g.FillEllipse(Brush, r)
                    If Pen IsNot Nothing Then g.DrawEllipse(Pen, r)
                Next
            End Sub

            Friend Overrides Function Bounds() As RectangleF
                Return Circles().Aggregate(RectangleF.Empty, Function(a, b) Union(a, b))
            End Function

            Friend Overrides Function Hit(p As PointF, tol As Single) As Boolean
                Return Circles().Any(Function(r) RectangleF.Inflate(r, tol, tol).Contains(p))
            End Function
        End Class
    End Class

    ''' <summary>
    ''' I-shaped section (top tee over bottom tee, split by OpeningDiameter when TwoParts); its
    ''' top-left corner is at the offset.
    ''' </summary>
    Public Class SciGUniversalCrossSection
        Inherits GElementBase
        Public TopFlangeThk, TopFlangeWidth, TopWebThk, TopHeight As Double
        Public BotFlangeThk, BotFlangeWidth, BotWebThk, BotHeight, OpeningDiameter As Double
        Public TwoParts As Boolean

        Public Sub UpdateGeometry()
            Touch()
        End Sub

        Private Function Polygons() As PointF()()
            Dim cx = Math.Max(TopFlangeWidth, BotFlangeWidth) / 2
            Dim y0 = TopHeight + If(TwoParts, OpeningDiameter, 0), yb = y0 + BotHeight
            ' Right-hand side (full width, y) from top to bottom; the left side mirrors it.
            Dim top = {(TopFlangeWidth, 0.0), (TopFlangeWidth, TopFlangeThk), (TopWebThk, TopFlangeThk), (TopWebThk, TopHeight)}
            Dim bot = {(BotWebThk, y0), (BotWebThk, yb - BotFlangeThk), (BotFlangeWidth, yb - BotFlangeThk), (BotFlangeWidth, yb)}
            Dim shape = Function(side As IEnumerable(Of (Double, Double))) side.Select(Function(s) New PointF(CSng(cx + s.Item1 / 2), CSng(s.Item2))) _
                .Concat(side.Reverse().Select(Function(s) New PointF(CSng(cx - s.Item1 / 2), CSng(s.Item2)))).ToArray()
            Return If(TwoParts, {shape(top), shape(bot)}, {shape(top.Concat(bot))})
        End Function

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            For Each poly In Polygons()
                If Brush IsNot Nothing Then g.FillPolygon(Brush, poly)
                If Pen IsNot Nothing Then g.DrawPolygon(Pen, poly)
            Next
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return BoundsOf(Polygons().SelectMany(Function(a) a))
        End Function
    End Class
End Namespace

Namespace Sci.Graphics.Dimensions
    ''' <summary>
    ''' Linear dimension: the dimension line runs through the definition point at Angle (radians),
    ''' between the feet of the two extension points; arrows and text keep a fixed screen size.
    ''' </summary>
    Public Class SciGDimLinear
        Inherits GElementBase
        Private def, e1, e2 As PointF
        Private label As RectangleF
        Public Property Angle As Double
        Public Property DimText As String
        Public Property TextBrush As Brush = Brushes.Black

        Public Sub SetDefinitionPoint(v As GLib.Vector3, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            def = New PointF(CSng(v.X), CSng(v.Y))
            Touch()
        End Sub

        Public Sub SetExtensionPoint1(v As GLib.Vector3, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            e1 = New PointF(CSng(v.X), CSng(v.Y))
            Touch()
        End Sub

        Public Sub SetExtensionPoint2(v As GLib.Vector3, Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            e2 = New PointF(CSng(v.X), CSng(v.Y))
            Touch()
        End Sub

        Public Sub Update(Optional full As Boolean = True)
            Touch()
        End Sub

        Private Function Foot(e As PointF) As PointF
            Dim dx = CSng(Math.Cos(Angle)), dy = CSng(Math.Sin(Angle))
            Dim t = (e.X - def.X) * dx + (e.Y - def.Y) * dy
            Return New PointF(def.X + dx * t, def.Y + dy * t)
        End Function

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            Dim s = g.Transform.Elements(0), f1 = Foot(e1), f2 = Foot(e2)
            If Pen IsNot Nothing Then
                g.DrawLine(Pen, e1, f1)
                g.DrawLine(Pen, e2, f2)
                g.DrawLine(Pen, f1, f2)
                Arrow(g, f1, f2, 8 / s, Pen.Color)
                Arrow(g, f2, f1, 8 / s, Pen.Color)
            End If
            If String.IsNullOrEmpty(DimText) Then Return
            Using font As New Font(FontFamily.GenericSansSerif, 12 / s, GraphicsUnit.Pixel)
                Dim sz = g.MeasureString(DimText, font), gap = 2 / s
                Dim deg = Angle * 180 / Math.PI
                If deg >= 90 Then deg -= 180
                If deg < -90 Then deg += 180
                Dim st = g.Save()
                g.TranslateTransform((f1.X + f2.X) / 2, (f1.Y + f2.Y) / 2)
                g.RotateTransform(CSng(deg))
                g.DrawString(DimText, font, TextBrush, -sz.Width / 2, -sz.Height - gap)
                g.Restore(st)
                ' World box around the rotated text, kept for picking.
                Dim r = deg * Math.PI / 180, c = Math.Abs(Math.Cos(r)), sn = Math.Abs(Math.Sin(r))
                Dim w = CSng(sz.Width * c + sz.Height * sn), h = CSng(sz.Width * sn + sz.Height * c)
                Dim cx = (f1.X + f2.X) / 2 + CSng(Math.Sin(r)) * (sz.Height / 2 + gap)
                Dim cy = (f1.Y + f2.Y) / 2 - CSng(Math.Cos(r)) * (sz.Height / 2 + gap)
                label = New RectangleF(cx - w / 2, cy - h / 2, w, h)
            End Using
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return BoundsOf({e1, e2, Foot(e1), Foot(e2)})
        End Function

        Friend Overrides Function Hit(p As PointF, tol As Single) As Boolean
            Return RectangleF.Inflate(Union(Bounds(), label), tol, tol).Contains(p)
        End Function
    End Class

    ''' <summary>Leader line through its points with an arrow (ArrowSize pixels) at the first point.</summary>
    Public Class SciGDimLeader
        Inherits GElementBase
        Private ReadOnly pts As New List(Of PointF)
        Public Property ArrowSize As Integer = 8

        Public Sub AddPoints(points As GLib.Vector3(), Optional cs As GCoordinateSystem = GCoordinateSystem.World)
            pts.AddRange(points.Select(Function(v) New PointF(CSng(v.X), CSng(v.Y))))
            Touch()
        End Sub

        Public Sub ClearAllPoints()
            pts.Clear()
            Touch()
        End Sub

        Friend Overrides Sub Paint(g As Gdi.Graphics)
            If pts.Count < 2 OrElse Pen Is Nothing Then Return
            g.DrawLines(Pen, pts.ToArray())
            Arrow(g, pts(0), pts(1), ArrowSize / g.Transform.Elements(0), Pen.Color)
        End Sub

        Friend Overrides Function Bounds() As RectangleF
            Return BoundsOf(pts)
        End Function
    End Class
End Namespace
