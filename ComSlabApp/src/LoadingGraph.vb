' Draws a schematic of the slab between two end supports and places one coloured rectangle on it
' for each parallel, perpendicular and point load, scaled by the span. The constructor builds the
' fixed drawing once through Init and then fills the three brush palettes. showGraph is called
' whenever the loads change. It reuses the rectangles already on each of the three layers and
' matches them to loads by their Number. The child at index Number - 1 of a layer belongs to the
' load with that Number. Between the supports the drawing runs from x = 5 to x = 205, and the slab
' edges lie at y = 5 and y = 95.
Imports GLib
Imports GLib.GDrawing
Imports GLib.GDrawing.GElement
Imports ComSlabController

Public Class LoadingGraph : Inherits UserControl


    Dim editor As GEditor
    Dim DrawingCanvas As GDrawing.GDrawingCanvas
    Dim p1 As GPolyline
    Dim p2 As GPolyline

    Dim parallelLayer As GLayer
    Dim pointLayer As GLayer
    Dim perpendicularLayer As GLayer
    ''' <summary>
    ''' Palettes indexed by load Number - 1. There are five colours for parallel and for point loads
    ''' and ten for perpendicular loads, so those are the highest Numbers that get a colour; a
    ''' larger Number has no brush at that index.
    ''' </summary>
    Dim parallel_brushesList As List(Of Brush)
    Dim perp_brushesList As List(Of Brush)
    Dim point_brushesList As List(Of Brush)

    Sub New()
        Init()

        parallel_brushesList = New List(Of Brush)
        perp_brushesList = New List(Of Brush)
        point_brushesList = New List(Of Brush)

        parallel_brushesList.Add(Brushes.DarkRed)
        parallel_brushesList.Add(Brushes.Red)
        parallel_brushesList.Add(Brushes.IndianRed)
        parallel_brushesList.Add(Brushes.Tomato)
        parallel_brushesList.Add(Brushes.LightSalmon)

        perp_brushesList.Add(Brushes.DarkBlue)
        perp_brushesList.Add(Brushes.MediumBlue)
        perp_brushesList.Add(Brushes.DodgerBlue)
        perp_brushesList.Add(Brushes.RoyalBlue)
        perp_brushesList.Add(Brushes.DeepSkyBlue)
        perp_brushesList.Add(Brushes.SkyBlue)
        perp_brushesList.Add(Brushes.SteelBlue)
        perp_brushesList.Add(Brushes.CornflowerBlue)
        perp_brushesList.Add(Brushes.LightSteelBlue)
        perp_brushesList.Add(Brushes.Lavender)

        point_brushesList.Add(Brushes.DarkGreen)
        point_brushesList.Add(Brushes.Green)
        point_brushesList.Add(Brushes.SeaGreen)
        point_brushesList.Add(Brushes.Lime)
        point_brushesList.Add(Brushes.GreenYellow)
    End Sub

    ''' <summary>
    ''' Builds the editor and every element that does not depend on the project: the three empty
    ''' load layers, both support symbols, the dashed support lines and the top and bottom slab
    ''' edges. It then fits the view and docks the editor in this control.
    ''' </summary>
    Private Sub Init()
        editor = New GEditor
        DrawingCanvas = editor.DrawingCanvas

        parallelLayer = New GLayer()
        ' Each origin is 0,0 in application coordinates, so the rectangles placed by showGraph
        ' share coordinates with the outline drawn below.
        parallelLayer.SetOrigin(0, 0, GCoordinateSystem.ApplicationCoordinate)
        pointLayer = New GLayer()
        pointLayer.SetOrigin(0, 0, GCoordinateSystem.ApplicationCoordinate)
        perpendicularLayer = New GLayer()
        perpendicularLayer.SetOrigin(0, 0, GCoordinateSystem.ApplicationCoordinate)

        DrawingCanvas.AddChild(parallelLayer)
        DrawingCanvas.AddChild(pointLayer)
        DrawingCanvas.AddChild(perpendicularLayer)

        Dim p1 = GPolyline.CreatePolyline()
        ' Eleven points trace the left support symbol within x 0..5 and y 0..100. The path ends on
        ' the vertical stroke at x = 2.5, running from y = 95 down to y = 5.
        Dim arrangementPoints As PointF() = New PointF() {New PointF, New PointF, New PointF, New PointF, New PointF, New PointF _
                                                              , New PointF, New PointF, New PointF, New PointF, New PointF}
        arrangementPoints(0).X = 0
        arrangementPoints(0).Y = 5
        arrangementPoints(1).X = 5
        arrangementPoints(1).Y = 5
        arrangementPoints(2).X = 5
        arrangementPoints(2).Y = 0
        arrangementPoints(3).X = 2.5
        arrangementPoints(3).Y = 5
        arrangementPoints(4).X = 0
        arrangementPoints(4).Y = 0
        arrangementPoints(5).X = 0
        arrangementPoints(5).Y = 100
        arrangementPoints(6).X = 2.5
        arrangementPoints(6).Y = 95
        arrangementPoints(7).X = 5
        arrangementPoints(7).Y = 100
        arrangementPoints(8).X = 5
        arrangementPoints(8).Y = 95
        arrangementPoints(9).X = 2.5
        arrangementPoints(9).Y = 95
        arrangementPoints(10).X = 2.5
        arrangementPoints(10).Y = 5

        p1 = GPolyline.CreatePolyline()
        p1.Pen = New Pen(Color.Black, 0.1)
        DrawingCanvas.AddChild(p1)
        p1.AddPoints(arrangementPoints)
        p1.Update()
        ' With Closed set to False, the last point (2.5, 5) is not joined back to the first point
        ' (0, 5).
        p1.Closed = False
        p1.Brush = Brushes.Black
        p1.Draggable = False
        p1.Pickable = False

        Dim l1 As GLine = GLine.CreateLine()
        DrawingCanvas.AddChild(l1)
        ' The dashed line sits at x = 4.8, just inside the support's inner edge at x = 5, and runs
        ' from the top slab edge at y = 5 to the bottom edge at y = 95.
        l1.SetStartPoint(4.8, 5)
        l1.SetEndPoint(4.8, 95)
        l1.Pen = New Pen(Color.Black, 0.5)
        l1.Pen.DashStyle = Drawing2D.DashStyle.Dash
        l1.Draggable = False
        l1.Pickable = False

        Dim p2 = GPolyline.CreatePolyline()
        Dim arrangementPoints2 As PointF() = New PointF() {New PointF, New PointF, New PointF, New PointF, New PointF, New PointF _
                                                              , New PointF, New PointF, New PointF, New PointF, New PointF}
        ' The right support mirrors the left one about x = 105, so every x here is 210 minus the
        ' matching left-hand x, and the shape occupies x 205..210.
        arrangementPoints2(0).X = 210
        arrangementPoints2(0).Y = 5
        arrangementPoints2(1).X = 205
        arrangementPoints2(1).Y = 5
        arrangementPoints2(2).X = 205
        arrangementPoints2(2).Y = 0
        arrangementPoints2(3).X = 207.5
        arrangementPoints2(3).Y = 5
        arrangementPoints2(4).X = 210
        arrangementPoints2(4).Y = 0
        arrangementPoints2(5).X = 210
        arrangementPoints2(5).Y = 100
        arrangementPoints2(6).X = 207.5
        arrangementPoints2(6).Y = 95
        arrangementPoints2(7).X = 205
        arrangementPoints2(7).Y = 100
        arrangementPoints2(8).X = 205
        arrangementPoints2(8).Y = 95
        arrangementPoints2(9).X = 207.5
        arrangementPoints2(9).Y = 95
        arrangementPoints2(10).X = 207.5
        arrangementPoints2(10).Y = 5

        p2.Pen = New Pen(Color.Black, 0.1)
        DrawingCanvas.AddChild(p2)
        p2.AddPoints(arrangementPoints2)
        p2.Update()
        p2.Closed = False
        p2.Brush = Brushes.Black
        p2.Draggable = False
        p2.Pickable = False

        Dim l2 As GLine = GLine.CreateLine()
        DrawingCanvas.AddChild(l2)
        ' The position 205.2 mirrors the left dashed line at 4.8.
        l2.SetStartPoint(205.2, 5)
        l2.SetEndPoint(205.2, 95)
        l2.Pen = New Pen(Color.Black, 0.5)
        l2.Pen.DashStyle = Drawing2D.DashStyle.Dash
        l2.Draggable = False
        l2.Pickable = False

        Dim flowPoints As GPolyline = GPolyline.CreatePolyline()
        ' The top slab edge runs at y = 5 from the left support (x = 5) to the right support (x =
        ' 205). A zigzag break mark between x = 100 and x = 110 dips to y = 0 and rises to y = 10.
        flowPoints.AddLine(5, 5, 100, 5)
        flowPoints.AddLine(100, 5, 102.5, 0)
        flowPoints.AddLine(102.5, 0, 107.5, 10)
        flowPoints.AddLine(107.5, 10, 110, 5)
        flowPoints.AddLine(110, 5, 205, 5)
        flowPoints.Pen = New Pen(Color.Black, 0.5)
        flowPoints.Update()

        DrawingCanvas.AddChild(flowPoints)
        flowPoints.Draggable = False
        flowPoints.Pickable = False

        Dim flowPoints2 As GPolyline = GPolyline.CreatePolyline()
        ' The bottom slab edge repeats the same path at y = 95, with its break mark between y = 90
        ' and y = 100.
        flowPoints2.AddLine(5, 95, 100, 95)
        flowPoints2.AddLine(100, 95, 102.5, 90)
        flowPoints2.AddLine(102.5, 90, 107.5, 100)
        flowPoints2.AddLine(107.5, 100, 110, 95)
        flowPoints2.AddLine(110, 95, 205, 95)
        flowPoints2.Pen = New Pen(Color.Black, 0.5)
        flowPoints2.Update()

        DrawingCanvas.AddChild(flowPoints2)
        flowPoints2.Draggable = False
        flowPoints2.Pickable = False

        ' A hidden line reaches past the right support to x = 215 at y = 5. It is added to the
        ' canvas before ZoomToFit and set invisible, so it draws nothing.
        Dim ll As GLine = GLine.CreateLine()
        DrawingCanvas.AddChild(ll)
        ll.SetStartPoint(210, 5)
        ll.SetEndPoint(215, 5)
        ll.Visible = False

        DrawingCanvas.ZoomToFit()
        DrawingCanvas.AutoZoomToFitOnResize = True
        Me.Controls.Add(editor)
        editor.Dock = DockStyle.Fill

        DrawingCanvas.ShowAxes(False)
    End Sub

    ''' <summary>
    ''' Brings the three load layers into line with the project's current loads. A load's rectangle
    ''' is reused when its layer already has a child at Number - 1, and otherwise it is created. Its
    ''' position and size are then set from scratch, so repeated calls do not duplicate shapes.
    ''' </summary>
    Public Sub showGraph()
        Dim span As Double = 0
        ' SpanType 2 uses the longer of the two spans, and every other type uses Span1. All x
        ' positions and sizes below are divided by this value, so a zero span gives infinite or
        ' NaN sizes instead of an exception.
        If ProjectManager.Project.ComdeckStructure.Span.SpanType = 2 Then
            span = Math.Max(ProjectManager.Project.ComdeckStructure.Span.Span1, ProjectManager.Project.ComdeckStructure.Span.Span2)
        Else
            span = ProjectManager.Project.ComdeckStructure.Span.Span1
        End If

        ' Drops the children beyond the load count, starting from the last index so each removal
        ' leaves the lower indices unchanged. For example, with 4 children and 2 loads, indices 3
        ' and then 2 are removed.
        If parallelLayer.Children.Length > ProjectManager.Project.Loading.ParallelLoads.Count Then

            For index As Integer = parallelLayer.Children.Length - 1 To ProjectManager.Project.Loading.ParallelLoads.Count Step -1
                parallelLayer.RemoveChild(parallelLayer.Children(index))
            Next
        End If
        For Each l As ParallelLoad In ProjectManager.Project.Loading.ParallelLoads
            Dim loadRect As GRectangle

            loadRect = GRectangle.CreateRectangle()

            ' When the layer has no child at Number - 1, this lookup throws. The catch turns that
            ' into Nothing so a new rectangle is created below.
            Try
                loadRect = parallelLayer.Children(CType(l.Number - 1, Integer))
            Catch ex As Exception

                loadRect = Nothing
            End Try

            If loadRect Is Nothing Then
                loadRect = GRectangle.CreateRectangle()
                loadRect.SetData(100, 50, 50, 20, GCoordinateSystem.ApplicationCoordinate)
                ' The rectangle is inserted at index Number - 1 so the next call finds it again by
                ' the same index.
                parallelLayer.AddChild(CType(l.Number - 1, Integer), loadRect)

                loadRect.Brush = parallel_brushesList(l.Number - 1)

                loadRect.Draggable = False
                loadRect.Pickable = False
            End If

            ' Lengths are scaled by 0.2 / span and x is offset by the support edge at 5, so a
            ' position of 1000 × span lands at x = 205. With span = 4, a load from 1000 to 3000
            ' gives x = 55 and width = 100.
            Dim loadWidth As Single = (((l.Parallel_loadEnd - l.Parallel_loadStart) * 0.2 / span))
            Dim loadHeight As Single = (l.Parallel_b0 * 0.2 / span)
            Dim loadX As Single = l.Parallel_loadStart * 0.2 / span + 5
            ' The rectangle is centred vertically on y = 50, midway between the slab edges at 5
            ' and 95.
            Dim loadY = 50 - (loadHeight / 2)

            loadRect.SetData(loadX, loadY, loadWidth, loadHeight,
                             GCoordinateSystem.ApplicationCoordinate)
        Next

        If perpendicularLayer.Children.Length > ProjectManager.Project.Loading.PerpendicularLoads.Count Then

            For index As Integer = perpendicularLayer.Children.Length - 1 To ProjectManager.Project.Loading.PerpendicularLoads.Count Step -1
                perpendicularLayer.RemoveChild(perpendicularLayer.Children(index))
            Next
        End If
        For Each l As PerpendicularLoad In ProjectManager.Project.Loading.PerpendicularLoads
            Dim loadRect As GRectangle

            loadRect = GRectangle.CreateRectangle()

            Try
                loadRect = perpendicularLayer.Children(CType(l.Number - 1, Integer))
            Catch ex As Exception

                loadRect = Nothing
            End Try

            If loadRect Is Nothing Then
                loadRect = GRectangle.CreateRectangle()
                perpendicularLayer.AddChild(CType(l.Number - 1, Integer), loadRect)
                loadRect.Brush = perp_brushesList(l.Number - 1)
                loadRect.Draggable = False
                loadRect.Pickable = False
            End If

            ' Only the width comes from b0. The height is fixed at 90 from y = 5, so the strip
            ' covers the full slab depth, and it is centred on Perpendicular_x. With span = 4, x =
            ' 2000 and b0 = 400, width = 20 and loadX = 100 + 5 - 10 = 95.
            Dim loadWidth As Single = (l.Perpendicular_b0 * 0.2 / span)
            Dim loadHeight As Single = 90
            Dim loadX As Single = ((l.Perpendicular_x * 0.2 / span) + 5 - (loadWidth / 2))
            Dim loadY As Single = 5

            loadRect.SetData(loadX, loadY, loadWidth, loadHeight,
                             GCoordinateSystem.ApplicationCoordinate)
        Next

        If pointLayer.Children.Length > ProjectManager.Project.Loading.PointLoads.Count Then

            For index As Integer = pointLayer.Children.Length - 1 To ProjectManager.Project.Loading.PointLoads.Count Step -1
                pointLayer.RemoveChild(pointLayer.Children(index))
            Next
        End If
        For Each l As PointLoading In ProjectManager.Project.Loading.PointLoads
            Dim loadRect As GRectangle

            loadRect = GRectangle.CreateRectangle()

            Try
                loadRect = pointLayer.Children(CType(l.Number - 1, Integer))
            Catch ex As Exception

                loadRect = Nothing
            End Try

            If loadRect Is Nothing Then
                loadRect = GRectangle.CreateRectangle()
                pointLayer.AddChild(CType(l.Number - 1, Integer), loadRect)
                loadRect.Brush = point_brushesList(l.Number - 1)
                loadRect.Draggable = False
                loadRect.Pickable = False
            End If

            ' The rectangle is Point_length by Point_b0, centred on (Point_location, 50). With
            ' span = 4, location 2000, length 200 and b0 400, the result is width 10, height 20, x
            ' = 105 - 5 = 100 and y = 50 - 10 = 40.
            Dim loadWidth As Single = (l.Point_length * 0.2 / span)
            Dim loadHeight As Single = (l.Point_b0 * 0.2 / span)
            Dim loadX As Single = ((l.Point_location * 0.2 / span) + 5 - (loadWidth / 2))
            Dim loadY = 50 - (loadHeight / 2)

            loadRect.SetData(loadX, loadY, loadWidth, loadHeight,
                             GCoordinateSystem.ApplicationCoordinate)
        Next
    End Sub
End Class
