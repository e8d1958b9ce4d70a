' Draws a side elevation of a composite slab on a GLib drawing canvas hosted in a Windows Forms
' user control, and reports which dimension the user clicks. ShowGraph picks one of two drawing
' methods from the current design code. Each method clears the one shared layer and reads span
' type, span lengths, prop arrangement and widths from
' ProjectManager.Project.ComdeckStructure.Span. It then scales the spans onto a fixed 400-unit
' drawing length and adds the slab outline, support sections, props and dimension objects. The
' span and support-width dimensions are kept in fields. The mouse and click handlers, attached at
' the end of every drawing, compare the picked element with those fields by reference and raise
' SetFocus with a property key.
Imports GLib
Imports Sci.Graphics
Imports Sci.Graphics.Dimensions
Imports ComSlabController
''' <summary>
''' The control holds a GEditor that fills its whole area. Construction runs Init first, and every
''' drawing method depends on that, because each one writes into mainLayer and calls DrawingCanvas.
''' </summary>
Public Class GeneralArrangementGraph
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Child control created in Init and added to this control's Controls. Its DrawingCanvas is
    ''' cached in the next field so the drawing methods do not fetch it again.
    ''' </summary>
    Private editor As GLib.GEditor
    Private DrawingCanvas As GLib.GDrawing.GDrawingCanvas
    ''' <summary>
    ''' Span dimensions are recreated on every drawing. side2Dim is assigned only for multi-span
    ''' drawings and side3Dim only for three-span drawings in ShowECGraph. A later single-span
    ''' drawing leaves them holding their previous object, or Nothing if none was ever made. The
    ''' mouse and click handlers test picked elements against these fields by reference.
    ''' </summary>
    Private side1Dim, side2Dim, side3Dim As SciGDimLinear
    ''' <summary>
    ''' Dimension across the first support section. Both drawing methods recreate it, and its label
    ''' is SupWidth followed by " mm". It is always assigned by the time AddEvents attaches the
    ''' handlers.
    ''' </summary>
    Private suppWidthDim As SciGDimLinear
    ''' <summary>
    ''' The one layer that holds every drawn element. Both drawing methods call RemoveAllChildren on
    ''' it first, so a redraw replaces the elevation instead of drawing on top of the old one.
    ''' </summary>
    Private mainLayer As GLib.GDrawing.GElement.GLayer
    ''' <summary>
    ''' Fill colour for slab outlines. It is passed as both the start and end colour of a
    ''' LinearGradientBrush, so the fill comes out as one flat grey.
    ''' </summary>
    Private slabBackgroundColor As Drawing.Color = Color.LightGray
    ''' <summary>
    ''' Raised only by OnCanvasClick, with "suppWidth", "side1" or "side2", so the host can move
    ''' focus to the matching input.
    ''' </summary>
    Public Event SetFocus(ByVal propName As String)

    Public Sub New()
        ' Building the editor and layer here means ShowGraph can be called at any later time
        ' without further setup.
        Init()
    End Sub

    Private Sub Init()

        ' The editor comes first because the canvas is taken from it. Elements added to
        ' DrawingCanvas are therefore the ones this editor displays.
        editor = New GLib.GEditor
        DrawingCanvas = editor.DrawingCanvas

        mainLayer = New GLib.GDrawing.GElement.GLayer
        ' Puts the layer origin at world (0, 0), so the fixed coordinates used by both drawing
        ' methods are measured from the world origin.
        mainLayer.SetOrigin(0, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
        ' Attaches the layer to the canvas once. Later drawings only empty and refill it and never
        ' add it again.
        DrawingCanvas.AddChild(mainLayer)

        Me.Controls.Add(editor)
        ' Docking to Fill makes the editor follow this control's size, which the drawing methods
        ' rely on together with AutoZoomToFitOnResize.
        editor.Dock = DockStyle.Fill

    End Sub
    ''' <summary>
    ''' Chooses the drawing by design code name. Exactly "BS5950" selects showBSGraph, and any other
    ''' name selects ShowECGraph. Both end by calling AddEvents, so the canvas becomes clickable
    ''' only after the first call.
    ''' </summary>
    Public Sub ShowGraph()
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            showBSGraph()
        Else
            ShowECGraph()
        End If

    End Sub
    ''' <summary>
    ''' Builds the elevation for the non-BS5950 code. Span type 1–3 together with the concrete span
    ''' type choose the slab outline shape, and Deck_Prop chooses zero, one or two props per span.
    ''' All positions are in fixed drawing units; only the labels show the stored lengths.
    ''' </summary>
    Public Sub ShowECGraph()
        mainLayer.RemoveAllChildren()


        ' Fixed layout units, not project values. With a support width of 30 and offsets of 25,
        ' the slab starts at x = 25 + 30 / 2 = 40, the centre of the first support section.
        Dim suppWidth As Integer = 30
        Dim sideXOfset As Integer = 25
        Dim sideYOfset As Integer = 25
        Dim depth As Integer = 25
        Dim suppWidthX As Single
        suppWidthX = suppWidth
        ' SpanType gives the number of spans drawn. ConcreteSpanType decides whether the slab runs
        ' past the end supports. Deck_Prop is tested against 1 and 2 further down.
        Dim spanType As Integer = ProjectManager.Project.ComdeckStructure.Span.SpanType
        Dim concreteSpanType As Integer = ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType
        Dim deckingProp As Integer = ProjectManager.Project.ComdeckStructure.Span.Deck_Prop

        Dim spanLength As Single = sideXOfset

        Dim span1L As Single
        Dim span2L As Single
        Dim span3L As Single

        ' side = 400 is the drawn length of the whole supported run, whatever the real spans are.
        ' propWidth = 40 is how far a slab end extends past its end support in the overhanging
        ' cases.
        Dim propWidth As Integer = 40 ' mm
        Dim side As Integer = 400

        ' One span takes the full 400, so the slab runs from x = 40 to x = 440.
        If spanType = 1 Then
            span1L = side
        ElseIf spanType = 2 Then
            Dim span1_2 As Single = ProjectManager.Project.ComdeckStructure.Span.Span1
            Dim span2_2 As Single = ProjectManager.Project.ComdeckStructure.Span.Span2
            ' Replacing a zero span with 1e-6 prevents a division by zero on the next line. If
            ' only Span1 is 0, the first span is drawn with almost no length. If both are 0, the
            ' ratio is 1 and each span gets 200.
            If span1_2 = 0 Then span1_2 = 0.000001
            If span2_2 = 0 Then span2_2 = 0.000001
            ' Splits 400 in proportion to Span1 : Span2. Example: Span1 = 3 and Span2 = 5 give
            ' span1_2 = 400 / (1 + 5 / 3) = 150, and the next line gives span2_2 = 250.
            span1_2 = side / (1 + span2_2 / span1_2)
            span2_2 = side - span1_2
            span1L = span1_2
            span2L = span2_2

        ElseIf spanType = 3 Then
            ' Three spans are always drawn equal, 400 / 3 ≈ 133.33 each, whatever lengths are
            ' stored.
            span1L = 400 / 3
            span2L = 400 / 3
            span3L = 400 / 3
        End If

        ' Stays Nothing unless one of the span and concrete combinations below fills it. In that
        ' case the slab outline and the reference lines are skipped further down.
        Dim suppPoints() As PointF = Nothing
        Dim mainLine1 As GLib.GDrawing.GElement.GLine = GLib.GDrawing.GElement.GLine.CreateLine()
        Dim mainLine2 As GLib.GDrawing.GElement.GLine = GLib.GDrawing.GElement.GLine.CreateLine()
        Dim mainLine4 As GLib.GDrawing.GElement.GLine = GLib.GDrawing.GElement.GLine.CreateLine()
        mainLine1.Draggable = False
        mainLine1.Pickable = False
        mainLine1.Visible = True
        mainLine1.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
        mainLine2.Draggable = False
        mainLine2.Pickable = False
        mainLine2.Visible = False
        mainLine2.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 4)
        mainLine4.Draggable = False
        mainLine4.Pickable = False
        mainLine4.Visible = False
        mainLine4.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 4)
        ' Records the drawn case as a code from 1 to 7: codes 1–3 are single spans, 4–5 two spans
        ' and 6–7 three spans. The dimension section further down uses only these ranges. Any
        ' other pair of spanType and concreteSpanType leaves the code at 0, which still selects
        ' the single-span dimension.
        Dim spanType1 As Integer
        ' Plain rectangle. Points 0–4 trace x = 40 → 440 along the top at y = 55 and back along
        ' the bottom at y = 75. The last point repeats the first so the outline returns to its
        ' start.
        If spanType = 1 AndAlso concreteSpanType = 0 Then
            spanType1 = 1
            ReDim Preserve suppPoints(4)
            suppPoints(0).X = sideXOfset + suppWidthX / 2
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(2).Y = sideYOfset + 50
            suppPoints(3).X = sideXOfset + suppWidthX / 2
            suppPoints(3).Y = sideYOfset + 50
            suppPoints(4).X = sideXOfset + suppWidthX / 2
            suppPoints(4).Y = sideYOfset + 30
            ' The reference line runs the full slab length at y = 70, which is 5 above the bottom
            ' edge at y = 75.
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
        ElseIf spanType = 1 AndAlso concreteSpanType = 1 Then
            spanType1 = 2
            ReDim Preserve suppPoints(6)
            suppPoints(0).X = sideXOfset + suppWidthX / 2
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side + propWidth + 5
            suppPoints(2).Y = sideYOfset + 30 + 10
            suppPoints(3).X = sideXOfset + suppWidthX / 2 + side + propWidth - 5
            suppPoints(3).Y = sideYOfset + 30 + 15
            suppPoints(4).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(4).Y = sideYOfset + 30 + 20
            suppPoints(5).X = sideXOfset + suppWidthX / 2
            suppPoints(5).Y = sideYOfset + 30 + 20
            suppPoints(6).X = sideXOfset + suppWidthX / 2
            suppPoints(6).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            ' The reference line ends at x = 475, the inner point of the zigzag, so it stays
            ' inside the outline.
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side + propWidth - 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            ' Tick at the right support, x = 440, from the slab bottom at y = 75 up to the
            ' reference line at y = 70.
            mainLine2.SetStartPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.Visible = True
        ElseIf spanType = 1 AndAlso concreteSpanType = 2 Then
            spanType1 = 3
            ReDim Preserve suppPoints(8)
            suppPoints(0).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side + propWidth + 5
            suppPoints(2).Y = sideYOfset + 30 + 10
            suppPoints(3).X = sideXOfset + suppWidthX / 2 + side + propWidth - 5
            suppPoints(3).Y = sideYOfset + 30 + 15
            suppPoints(4).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(4).Y = sideYOfset + 30 + 20
            suppPoints(5).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(5).Y = sideYOfset + 30 + 20
            suppPoints(6).X = sideXOfset + suppWidthX / 2 - propWidth + 5
            suppPoints(6).Y = sideYOfset + 30 + 15
            suppPoints(7).X = sideXOfset + suppWidthX / 2 - propWidth - 5
            suppPoints(7).Y = sideYOfset + 30 + 10
            suppPoints(8).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(8).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2 - propWidth + 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side + propWidth - 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            ' Ticks mark both supports of the run: mainLine2 at x = 40 and mainLine4 at x = 440,
            ' both spanning y = 75 to 70.
            mainLine2.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetEndPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.Visible = True

            mainLine4.SetStartPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.Visible = True

        ElseIf spanType = 2 AndAlso concreteSpanType = 1 Then
            spanType1 = 4
            ReDim Preserve suppPoints(4)
            suppPoints(0).X = sideXOfset + suppWidthX / 2
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(2).Y = sideYOfset + 50
            suppPoints(3).X = sideXOfset + suppWidthX / 2
            suppPoints(3).Y = sideYOfset + 50
            suppPoints(4).X = sideXOfset + suppWidthX / 2
            suppPoints(4).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
        ElseIf spanType = 2 AndAlso concreteSpanType = 2 Then
            spanType1 = 5
            ReDim Preserve suppPoints(8)
            suppPoints(0).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side + propWidth + 5
            suppPoints(2).Y = sideYOfset + 30 + 10
            suppPoints(3).X = sideXOfset + suppWidthX / 2 + side + propWidth - 5
            suppPoints(3).Y = sideYOfset + 30 + 15
            suppPoints(4).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(4).Y = sideYOfset + 30 + 20
            suppPoints(5).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(5).Y = sideYOfset + 30 + 20
            suppPoints(6).X = sideXOfset + suppWidthX / 2 - propWidth + 5
            suppPoints(6).Y = sideYOfset + 30 + 15
            suppPoints(7).X = sideXOfset + suppWidthX / 2 - propWidth - 5
            suppPoints(7).Y = sideYOfset + 30 + 10
            suppPoints(8).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(8).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2 - propWidth + 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side + propWidth - 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetEndPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.Visible = True
            mainLine4.SetStartPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.Visible = True
        ElseIf spanType = 3 AndAlso concreteSpanType = 1 Then
            spanType1 = 6
            ReDim Preserve suppPoints(4)
            suppPoints(0).X = sideXOfset + suppWidthX / 2
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side
            suppPoints(2).Y = sideYOfset + 50
            suppPoints(3).X = sideXOfset + suppWidthX / 2
            suppPoints(3).Y = sideYOfset + 50
            suppPoints(4).X = sideXOfset + suppWidthX / 2
            suppPoints(4).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
        ElseIf spanType = 3 AndAlso concreteSpanType = 2 Then
            spanType1 = 7
            ReDim Preserve suppPoints(8)
            suppPoints(0).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + side + propWidth + 5
            suppPoints(2).Y = sideYOfset + 30 + 10
            suppPoints(3).X = sideXOfset + suppWidthX / 2 + side + propWidth - 5
            suppPoints(3).Y = sideYOfset + 30 + 15
            suppPoints(4).X = sideXOfset + suppWidthX / 2 + side + propWidth
            suppPoints(4).Y = sideYOfset + 30 + 20
            suppPoints(5).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(5).Y = sideYOfset + 30 + 20
            suppPoints(6).X = sideXOfset + suppWidthX / 2 - propWidth + 5
            suppPoints(6).Y = sideYOfset + 30 + 15
            suppPoints(7).X = sideXOfset + suppWidthX / 2 - propWidth - 5
            suppPoints(7).Y = sideYOfset + 30 + 10
            suppPoints(8).X = sideXOfset + suppWidthX / 2 - propWidth
            suppPoints(8).Y = sideYOfset + 30
            mainLine1.SetStartPoint(sideXOfset + suppWidthX / 2 - propWidth + 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine1.SetEndPoint(sideXOfset + suppWidthX / 2 + side + propWidth - 5, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetStartPoint(sideXOfset + suppWidthX / 2, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.SetEndPoint(sideXOfset + suppWidthX / 2, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine2.Visible = True

            mainLine4.SetStartPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.SetEndPoint(sideXOfset + suppWidthX / 2 + side, sideYOfset + 45, GLib.GDrawing.GElement.GCoordinateSystem.World)
            mainLine4.Visible = True
        End If
        ' The outline, reference line and ticks are drawn only when a case above set the points.
        If Not IsNothing(suppPoints) Then
            Dim supp As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            supp.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            mainLayer.AddChild(supp)
            ' The outline points are passed in the Client coordinate system, while the lines,
            ' dimensions and sections in this method are placed in World coordinates.
            supp.AddPoints(suppPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.Client)
            ' The bounds are read after AddPoints so the brush rectangle covers the finished
            ' outline. Both gradient colours are the same, which gives a flat fill.
            supp.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(supp.GetBounds(GLib.GDrawing.GElement.GCoordinateSystem.World), slabBackgroundColor, slabBackgroundColor, 90.0F)
            supp.Closed = True
            supp.Draggable = False
            supp.Pickable = False
            mainLayer.AddChild(mainLine1)
            ' A tick is added only when its branch set Visible to True, so hidden ticks never
            ' enter the layer.
            If mainLine2.Visible = True Then
                mainLayer.AddChild(mainLine2)
            End If
            If mainLine4.Visible = True Then
                mainLayer.AddChild(mainLine4)
            End If
        End If

        ' Codes 0–3 get one dimension over the whole drawn run, x = 40 to 440, labelled Span1 in
        ' metres. The definition point is at y = 25 and the first extension point at y = 45, both
        ' above the slab top at y = 55.
        If spanType1 < 4 Then
            side1Dim = New SciGDimLinear
            mainLayer.AddChild(side1Dim)
            side1Dim.Angle = 0
            side1Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint2(New Vector3(side + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side1Dim.Update(True)
            side1Dim.Draggable = False

        ElseIf spanType1 > 3 AndAlso spanType1 < 6 Then
            side1Dim = New SciGDimLinear
            mainLayer.AddChild(side1Dim)
            side1Dim.Angle = 0
            side1Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint2(New Vector3(span1L + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side1Dim.Update(True)
            side1Dim.Draggable = False

            side2Dim = New SciGDimLinear
            mainLayer.AddChild(side2Dim)
            side2Dim.Angle = 0
            side2Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint2(New Vector3(side + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            If spanType = 2 Then
                side2Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span2 & " m"
            Else
                side2Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            End If
            side2Dim.Update(True)
            side2Dim.Draggable = False
        ElseIf spanType1 > 5 AndAlso spanType1 < 8 Then

            side1Dim = New SciGDimLinear
            mainLayer.AddChild(side1Dim)
            side1Dim.Angle = 0
            side1Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint2(New Vector3(side / 3 + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side1Dim.Update(True)
            side1Dim.Draggable = False


            side2Dim = New SciGDimLinear
            mainLayer.AddChild(side2Dim)
            side2Dim.Angle = 0
            side2Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint2(New Vector3(span1L + span2L + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side2Dim.Update(True)
            side2Dim.Draggable = False


            side3Dim = New SciGDimLinear
            mainLayer.AddChild(side3Dim)
            side3Dim.Angle = 0
            side3Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2 + span1L + span2L, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side3Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2 + span1L + span2L, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side3Dim.SetExtensionPoint2(New Vector3(side + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side3Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side3Dim.Update(True)
            side3Dim.Draggable = False
        End If

        ' Support sections are built from a top part and a bottom part, each 25 tall with flanges
        ' suppWidthX = 30 wide, giving 50 units in all at y = 75–125 under the slab. This first
        ' section is offset to x = 25, so its centre lines up with the slab start at x = 40.
        Dim crossSection As SciGUniversalCrossSection
        crossSection = New SciGUniversalCrossSection
        crossSection.TopFlangeThk = 5
        crossSection.TopFlangeWidth = suppWidthX
        crossSection.TopWebThk = 5
        crossSection.TopHeight = 25
        crossSection.BotFlangeThk = 5
        crossSection.BotFlangeWidth = suppWidthX
        crossSection.BotWebThk = 5
        crossSection.BotHeight = 25
        crossSection.OpeningDiameter = 0
        crossSection.TwoParts = False

        crossSection.Brush = System.Drawing.Brushes.DarkGray
        crossSection.OffsetBy(sideXOfset, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
        crossSection.UpdateGeometry()
        mainLayer.AddChild(crossSection)
        crossSection.Draggable = False
        crossSection.Pickable = False

        ' Reads TopHeight + BotHeight (25 + 25) from the section just built, so it has to come
        ' after that section is configured. The extension points sit at y = 125 across x = 25 to
        ' 55, and the dimension line is at y = 145.
        suppWidthDim = New SciGDimLinear
        suppWidthDim.Angle = 0
        suppWidthDim.SetDefinitionPoint(New Vector3(sideXOfset, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.SetExtensionPoint1(New Vector3(sideXOfset, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.SetExtensionPoint2(New Vector3(sideXOfset + suppWidthX, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.DimText = ProjectManager.Project.ComdeckStructure.Span.SupWidth & " mm"
        suppWidthDim.Update(True)
        suppWidthDim.Draggable = False
        mainLayer.AddChild(suppWidthDim)

        ' The variable is reused for a new object, and the earlier section stays in the layer.
        ' This one sits at x = 25 + span1L. For one span that is 425, centred on the slab end at
        ' 440. For two spans with span1L = 150 it is 175, under the middle support.
        crossSection = New SciGUniversalCrossSection
        crossSection.TopFlangeThk = 5
        crossSection.TopFlangeWidth = suppWidthX
        crossSection.TopWebThk = 5
        crossSection.TopHeight = 25
        crossSection.BotFlangeThk = 5
        crossSection.BotFlangeWidth = suppWidthX
        crossSection.BotWebThk = 5
        crossSection.BotHeight = 25
        crossSection.OpeningDiameter = 0
        crossSection.TwoParts = False

        crossSection.OffsetBy(sideXOfset + span1L, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
        crossSection.Brush = System.Drawing.Brushes.DarkGray
        crossSection.UpdateGeometry()
        mainLayer.AddChild(crossSection)
        crossSection.Draggable = False
        crossSection.Pickable = False


        ' For two or three spans, a section at x = 25 + span1L + span2L. That is the end support
        ' for two spans (25 + 400 = 425) and the second interior support for three (25 + 266.7).
        If spanType > 1 Then
            crossSection = New SciGUniversalCrossSection
            crossSection.TopFlangeThk = 5
            crossSection.TopFlangeWidth = suppWidthX
            crossSection.TopWebThk = 5
            crossSection.TopHeight = 25
            crossSection.BotFlangeThk = 5
            crossSection.BotFlangeWidth = suppWidthX
            crossSection.BotWebThk = 5
            crossSection.BotHeight = 25
            crossSection.OpeningDiameter = 0
            crossSection.TwoParts = False

            crossSection.OffsetBy(sideXOfset + span1L + span2L, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            crossSection.Brush = System.Drawing.Brushes.DarkGray
            crossSection.UpdateGeometry()
            mainLayer.AddChild(crossSection)
            crossSection.Draggable = False
            crossSection.Pickable = False
        End If

        ' Three spans need a fourth section at x = 25 + 400 = 425, under the slab end.
        If spanType = 3 Then
            crossSection = New SciGUniversalCrossSection
            crossSection.TopFlangeThk = 5
            crossSection.TopFlangeWidth = suppWidthX
            crossSection.TopWebThk = 5
            crossSection.TopHeight = 25
            crossSection.BotFlangeThk = 5
            crossSection.BotFlangeWidth = suppWidthX
            crossSection.BotWebThk = 5
            crossSection.BotHeight = 25
            crossSection.OpeningDiameter = 0
            crossSection.TwoParts = False

            crossSection.OffsetBy(sideXOfset + span1L + span2L + span3L, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            crossSection.Brush = System.Drawing.Brushes.DarkGray
            crossSection.UpdateGeometry()
            mainLayer.AddChild(crossSection)
            crossSection.Draggable = False
            crossSection.Pickable = False
        End If

        ' Template shared by every prop: an open outline up the left side (x = 25), across the top
        ' and down the right side (x = 40), over y = 75–125, so it is 15 wide and 50 tall. Each
        ' prop copies these points and adds two diagonals crossing its top 20 units.
        Dim propPoints() As PointF
        Dim propWidthY As Single = 15
        ReDim propPoints(3)
        propPoints(0).X = sideXOfset
        propPoints(0).Y = sideYOfset + 50 + 50
        propPoints(1).X = sideXOfset
        propPoints(1).Y = sideYOfset + 50
        propPoints(2).X = sideXOfset + propWidthY
        propPoints(2).Y = sideYOfset + 50
        propPoints(3).X = sideXOfset + propWidthY
        propPoints(3).Y = sideYOfset + 50 + 50

        ' Deck_Prop = 1 draws one prop at mid-span of each drawn span. A single PropWidth
        ' dimension is created and moved to the prop it should label.
        If deckingProp = 1 Then
            Dim prop As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop)
            prop.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            ' The prop is positioned using half of span1L. The dimension below uses sideXOfset
            ' plus the same amount, so the two line up.
            prop.OffsetTo(span1L / 2, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.Update()
            prop.Closed = False
            prop.Draggable = False
            prop.Pickable = False

            ' Only one prop dimension exists per drawing. It is placed on the first prop for a
            ' single span here, then moved to the second span's prop when there is more than one
            ' span. Its Update waits until the final position is set.
            Dim propDim As SciGDimLinear = New SciGDimLinear
            mainLayer.AddChild(propDim)
            propDim.Angle = 0
            If spanType = 1 Then
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L / 2, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
            End If
            propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
            propDim.Draggable = False

            ' Second-span prop at span1L + span2L / 2. Example: span1L = 150 and span2L = 250 give
            ' 275, and the dimension moves to x = 25 + 275 = 300.
            If spanType > 1 Then
                Dim prop2 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop2)
                prop2.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop2.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop2.OffsetTo(span1L + span2L / 2, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.Update()
                prop2.Closed = False
                prop2.Draggable = False
                prop2.Pickable = False
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
            End If
            ' The third-span prop is added for three spans, but the dimension stays on the second
            ' span's prop.
            If spanType = 3 Then
                Dim prop3 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop3)
                prop3.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop3.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop3.OffsetTo(span1L + span2L + span3L / 2, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.Update()
                prop3.Closed = False
                prop3.Draggable = False
                prop3.Pickable = False
            End If
            ' Update runs after every position change above, so the dimension draws at its final
            ' place.
            propDim.Update(True)
        ElseIf deckingProp = 2 Then
            Dim prop As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop)
            prop.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            prop.OffsetTo(span1L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.Update()
            prop.Closed = False
            prop.Draggable = False
            prop.Pickable = False

            Dim prop1 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop1)
            prop1.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop1.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            prop1.OffsetTo(span1L * 2 / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.Update()
            prop1.Closed = False
            prop1.Draggable = False
            prop1.Pickable = False

            Dim propDim As SciGDimLinear = New SciGDimLinear
            mainLayer.AddChild(propDim)
            propDim.Angle = 0
            ' The label is set before the position. Update further down redraws it once the
            ' position is final.
            propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
            ' For a single span the dimension goes on the second prop, at 2/3 of span1L.
            If spanType = 1 Then
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L * 2 / 3, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L * 2 / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L * 2 / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
            End If

            ' For two or more spans, the second span gets props at its thirds, and the dimension
            ' moves to the first of them, at span1L + span2L / 3.
            If spanType > 1 Then
                Dim prop2 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop2)
                prop2.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop2.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop2.OffsetTo(span1L + span2L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.Update()
                prop2.Closed = False
                prop2.Draggable = False
                prop2.Pickable = False

                Dim prop3 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop3)
                prop3.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop3.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop3.OffsetTo(span1L + span2L * 2 / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.Update()
                prop3.Closed = False
                prop3.Draggable = False
                prop3.Pickable = False
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
            End If
            ' For three spans, the third span gets props at span1L + span2L + span3L / 3 and at
            ' 2/3 of span3L. Example: 266.7 + 44.4 = 311.1 and 266.7 + 88.9 = 355.6.
            If spanType = 3 Then
                Dim prop4 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop4)
                prop4.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop4.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop4.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop4.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop4.OffsetTo(span1L + span2L + span3L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop4.Update()
                prop4.Closed = False
                prop4.Draggable = False
                prop4.Pickable = False
                Dim prop5 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop5)
                prop5.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop5.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop5.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop5.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop5.OffsetTo(span1L + span2L + span3L * 2 / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop5.Update()
                prop5.Closed = False
                prop5.Draggable = False
                prop5.Pickable = False
            End If
            propDim.Update(True)
        End If

        ' Hides the axes, fits the view to everything just added, and keeps it fitted when the
        ' control is resized.
        DrawingCanvas.ShowAxes(False)

        DrawingCanvas.ZoomToFit()
        DrawingCanvas.AutoZoomToFitOnResize = True

        editor.Dock = DockStyle.Fill
        ' AddEvents runs after every drawing. It removes each handler before adding it, so
        ' repeated redraws do not stack subscriptions.
        AddEvents()
    End Sub
    ''' <summary>
    ''' Builds the elevation for the "BS5950" code. It handles one or two spans, and spanType 3 is
    ''' drawn as two equal spans plus an overhang. There is no concrete span type here, and props
    ''' are 25 wide instead of 15.
    ''' </summary>
    Public Sub showBSGraph()
        mainLayer.RemoveAllChildren()


        Dim suppWidth As Integer = 30
        Dim sideXOfset As Integer = 25
        Dim sideYOfset As Integer = 25
        Dim depth As Integer = 25
        Dim suppWidthX As Single
        suppWidthX = suppWidth
        Dim spanType As Integer = ProjectManager.Project.ComdeckStructure.Span.SpanType
        Dim deckingProp As Integer = ProjectManager.Project.ComdeckStructure.Span.Deck_Prop

        Dim spanLength As Single = sideXOfset

        Dim span1L As Single
        Dim span2L As Single
        Dim span4L As Single = 0


        Dim propWidth As Integer = 40 ' mm
        Dim side As Integer = 400

        ' Starts from the single-span length. Any spanType other than 2 or 3 keeps span1L = 400
        ' and span2L = 0.
        span1L = side
        If spanType = 2 Then
            Dim span1_2 As Single = ProjectManager.Project.ComdeckStructure.Span.Span1
            Dim span2_2 As Single = ProjectManager.Project.ComdeckStructure.Span.Span2
            If span1_2 = 0 Then span1_2 = 0.000001
            If span2_2 = 0 Then span2_2 = 0.000001
            ' Same proportional split as ShowECGraph. Example: Span1 = 2 and Span2 = 2 give span1L
            ' = 400 / 2 = 200 and span2L = 200.
            span1_2 = side / (1 + span2_2 / span1_2)
            span2_2 = side - span1_2
            span1L = span1_2
            span2L = span2_2

        ElseIf spanType = 3 Then
            ' SpanType 3 is drawn as two equal spans of 200 followed by an overhang, not as three
            ' spans.
            span1L = 200
            span2L = 200

        End If
        ' Total drawn length of the supported run: 400 for one span, and span1L + span2L
        ' otherwise. That is also 400 for spanTypes 2 and 3, because span2L = 400 − span1L or 200
        ' + 200. A spanType outside 1–3 gives 400 + 0.
        span4L = 0
        If spanType = 1 Then
            span4L = span1L
        Else
            span4L = span1L + span2L
        End If
        ' The slab extends topSide = 50 past the last support to x = 490 and ends in a zigzag at x
        ' = 495 and 485. This outline is added in World coordinates.
        If spanType = 3 Then
            Dim topSide As Integer = 50
            Dim suppPoints(6) As PointF
            suppPoints(0).X = sideXOfset + suppWidthX / 2
            suppPoints(0).Y = sideYOfset + 30
            suppPoints(1).X = sideXOfset + suppWidthX / 2 + span4L + topSide
            suppPoints(1).Y = sideYOfset + 30
            suppPoints(2).X = sideXOfset + suppWidthX / 2 + span4L + topSide + 5
            suppPoints(2).Y = sideYOfset + 30 + 10
            suppPoints(3).X = sideXOfset + suppWidthX / 2 + span4L + topSide - 5
            suppPoints(3).Y = sideYOfset + 30 + 15
            suppPoints(4).X = sideXOfset + suppWidthX / 2 + span4L + topSide
            suppPoints(4).Y = sideYOfset + 30 + 20
            suppPoints(5).X = sideXOfset + suppWidthX / 2
            suppPoints(5).Y = sideYOfset + 30 + 20
            suppPoints(6).X = sideXOfset + suppWidthX / 2
            suppPoints(6).Y = sideYOfset + 30
            Dim supp As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            supp.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            mainLayer.AddChild(supp)
            supp.AddPoints(suppPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            supp.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(supp.GetBounds(GLib.GDrawing.GElement.GCoordinateSystem.World), slabBackgroundColor, slabBackgroundColor, 90.0F)
            supp.Closed = True
            supp.Draggable = False
            supp.Pickable = False
        Else
            ' Every span type other than 3 gets a filled rectangle from (40, 55), span4L wide and
            ' 20 tall, covering x = 40–440 and y = 55–75. Its brush is built from the bounds after
            ' SetData.
            Dim rectSupp As GLib.GDrawing.GElement.GRectangle = GLib.GDrawing.GElement.GRectangle.CreateRectangle()
            mainLayer.AddChild(rectSupp)
            rectSupp.SetData(sideXOfset + suppWidthX / 2, sideYOfset + 30, span4L, 20, GLib.GDrawing.GElement.GCoordinateSystem.Client)
            rectSupp.IsFilledArea = True
            rectSupp.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(rectSupp.GetBounds(GLib.GDrawing.GElement.GCoordinateSystem.World), slabBackgroundColor, slabBackgroundColor, 90.0F)
            rectSupp.Draggable = False
            rectSupp.Pickable = False

        End If

        ' One span: one dimension from x = 40 to 40 + span4L = 440, labelled Span1.
        If spanType = 1 Then
            side1Dim = New SciGDimLinear
            mainLayer.AddChild(side1Dim)
            side1Dim.Angle = 0
            side1Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint2(New Vector3(span4L + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side1Dim.Update(True)
            side1Dim.Draggable = False

        Else
            ' Any other span type: two dimensions split at x = 40 + span1L. For spanType 3 the
            ' split is at 240 and the second label repeats Span1. A spanType outside 1–3 also
            ' lands here, where span2L = 0 gives a second dimension of zero length at x = 440.
            side1Dim = New SciGDimLinear
            mainLayer.AddChild(side1Dim)
            side1Dim.Angle = 0
            side1Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.SetExtensionPoint2(New Vector3(span1L + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side1Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            side1Dim.Update(True)
            side1Dim.Draggable = False

            side2Dim = New SciGDimLinear
            mainLayer.AddChild(side2Dim)
            side2Dim.Angle = 0
            side2Dim.SetDefinitionPoint(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint1(New Vector3(sideXOfset + suppWidthX / 2 + span1L, sideYOfset + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
            side2Dim.SetExtensionPoint2(New Vector3(span4L + sideXOfset + suppWidthX / 2, 0), GLib.GDrawing.GElement.GCoordinateSystem.World)
            If spanType = 2 Then
                side2Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span2 & " m"
            Else
                side2Dim.DimText = ProjectManager.Project.ComdeckStructure.Span.Span1 & " m"
            End If
            side2Dim.Update(True)
            side2Dim.Draggable = False

        End If


        ' First support section, at x = 25 and y = 75–125, the same shape as in ShowECGraph. The
        ' support-width dimension reads its heights.
        Dim crossSection As SciGUniversalCrossSection
        crossSection = New SciGUniversalCrossSection
        crossSection.TopFlangeThk = 5
        crossSection.TopFlangeWidth = suppWidthX
        crossSection.TopWebThk = 5
        crossSection.TopHeight = 25
        crossSection.BotFlangeThk = 5
        crossSection.BotFlangeWidth = suppWidthX
        crossSection.BotWebThk = 5
        crossSection.BotHeight = 25
        crossSection.OpeningDiameter = 0
        crossSection.TwoParts = False

        crossSection.Brush = System.Drawing.Brushes.DarkGray
        crossSection.OffsetBy(sideXOfset, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
        crossSection.UpdateGeometry()
        mainLayer.AddChild(crossSection)
        crossSection.Draggable = False
        crossSection.Pickable = False

        suppWidthDim = New SciGDimLinear
        suppWidthDim.Angle = 0
        suppWidthDim.SetDefinitionPoint(New Vector3(sideXOfset, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.SetExtensionPoint1(New Vector3(sideXOfset, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.SetExtensionPoint2(New Vector3(sideXOfset + suppWidthX, sideYOfset + 50 + crossSection.TopHeight + crossSection.BotHeight), GLib.GDrawing.GElement.GCoordinateSystem.World)
        suppWidthDim.DimText = ProjectManager.Project.ComdeckStructure.Span.SupWidth & " mm"
        suppWidthDim.Update(True)
        suppWidthDim.Draggable = False
        mainLayer.AddChild(suppWidthDim)

        crossSection = New SciGUniversalCrossSection
        crossSection.TopFlangeThk = 5
        crossSection.TopFlangeWidth = suppWidthX
        crossSection.TopWebThk = 5
        crossSection.TopHeight = 25
        crossSection.BotFlangeThk = 5
        crossSection.BotFlangeWidth = suppWidthX
        crossSection.BotWebThk = 5
        crossSection.BotHeight = 25
        crossSection.OpeningDiameter = 0
        crossSection.TwoParts = False

        ' Second section at x = 25 + span1L: the slab end for one span, or the middle support
        ' otherwise.
        crossSection.OffsetBy(sideXOfset + span1L, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
        crossSection.Brush = System.Drawing.Brushes.DarkGray
        crossSection.UpdateGeometry()
        mainLayer.AddChild(crossSection)
        crossSection.Draggable = False
        crossSection.Pickable = False


        ' Any span type other than 1 adds a section at x = 25 + span1L + span2L = 425. For
        ' spanType 3 that is the support before the overhang.
        If Not spanType = 1 Then
            crossSection = New SciGUniversalCrossSection
            crossSection.TopFlangeThk = 5
            crossSection.TopFlangeWidth = suppWidthX
            crossSection.TopWebThk = 5
            crossSection.TopHeight = 25
            crossSection.BotFlangeThk = 5
            crossSection.BotFlangeWidth = suppWidthX
            crossSection.BotWebThk = 5
            crossSection.BotHeight = 25
            crossSection.OpeningDiameter = 0
            crossSection.TwoParts = False

            crossSection.OffsetBy(sideXOfset + span1L + span2L, sideYOfset + 50, GLib.GDrawing.GElement.GCoordinateSystem.World)
            crossSection.Brush = System.Drawing.Brushes.DarkGray
            crossSection.UpdateGeometry()
            mainLayer.AddChild(crossSection)
            crossSection.Draggable = False
            crossSection.Pickable = False
        End If


        Dim propPoints(3) As PointF
        ' propWidthY takes spanLength, which holds sideXOfset = 25. BS props are therefore 25
        ' wide, at x = 25–50, instead of 15.
        Dim propWidthY As Single = spanLength
        propPoints(0).X = sideXOfset
        propPoints(0).Y = sideYOfset + 50 + 50
        propPoints(1).X = sideXOfset
        propPoints(1).Y = sideYOfset + 50
        propPoints(2).X = sideXOfset + propWidthY
        propPoints(2).Y = sideYOfset + 50
        propPoints(3).X = sideXOfset + propWidthY
        propPoints(3).Y = sideYOfset + 50 + 50

        ' Deck_Prop = 1: one prop at mid-span of the first span and, for any span type other than
        ' 1, one at mid-span of the second. The overhang gets no prop.
        If deckingProp = 1 Then
            Dim prop As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop)
            prop.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            prop.OffsetTo(span1L / 2, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.Update()
            prop.Closed = False
            prop.Draggable = False
            prop.Pickable = False

            ' For two spans, the second prop sits at span1L + span2L / 2, and the only prop
            ' dimension is placed on it. Example: span1L = span2L = 200 gives 300 and a dimension
            ' from x = 325 to 350.
            If Not spanType = 1 Then
                Dim prop2 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop2)
                prop2.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop2.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop2.OffsetTo(span1L + span2L / 2, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.Update()
                prop2.Closed = False
                prop2.Draggable = False
                prop2.Pickable = False

                Dim propDim As SciGDimLinear = New SciGDimLinear
                mainLayer.AddChild(propDim)
                propDim.Angle = 0
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L + span2L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
                propDim.Update(True)
                propDim.Draggable = False
            Else
                Dim propDim As SciGDimLinear = New SciGDimLinear
                mainLayer.AddChild(propDim)
                propDim.Angle = 0
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L / 2, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L / 2, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
                propDim.Update(True)
                propDim.Draggable = False
            End If
        ElseIf deckingProp = 2 Then
            Dim prop As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop)
            prop.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            prop.OffsetTo(span1L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop.Update()
            prop.Closed = False
            prop.Draggable = False
            prop.Pickable = False

            Dim prop1 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
            mainLayer.AddChild(prop1)
            prop1.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
            prop1.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

            prop1.OffsetTo(2 * span1L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
            prop1.Update()
            prop1.Closed = False
            prop1.Draggable = False
            prop1.Pickable = False
            ' For two spans, props go at the thirds of the second span as well, and the dimension
            ' labels the first of them at span1L + span2L / 3.
            If Not spanType = 1 Then
                Dim prop2 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop2)
                prop2.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop2.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop2.OffsetTo(span1L + span2L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop2.Update()
                prop2.Closed = False
                prop2.Draggable = False
                prop2.Pickable = False

                Dim propDim As SciGDimLinear = New SciGDimLinear
                mainLayer.AddChild(propDim)
                propDim.Angle = 0
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + span1L + span2L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
                propDim.Update(True)
                propDim.Draggable = False
                propDim.Pickable = False

                Dim prop3 As GLib.GDrawing.GElement.GPolyline = GLib.GDrawing.GElement.GPolyline.CreatePolyline()
                mainLayer.AddChild(prop3)
                prop3.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 0.1)
                prop3.AddPoints(propPoints, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset + propWidthY, sideYOfset + 50, sideXOfset, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.AddLine(sideXOfset, sideYOfset + 50, sideXOfset + propWidthY, sideYOfset + 50 + 20, GLib.GDrawing.GElement.GCoordinateSystem.World)

                prop3.OffsetTo(span1L + 2 * span2L / 3, 0, GLib.GDrawing.GElement.GCoordinateSystem.World)
                prop3.Update()
                prop3.Closed = False
                prop3.Draggable = False
                prop3.Pickable = False
            Else
                Dim propDim As SciGDimLinear = New SciGDimLinear
                mainLayer.AddChild(propDim)
                propDim.Angle = 0
                propDim.SetDefinitionPoint(New Vector3(sideXOfset + 2 * span1L / 3, sideYOfset + 50 + 50 + 20), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint1(New Vector3(sideXOfset + 2 * span1L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.SetExtensionPoint2(New Vector3(propWidthY + sideXOfset + 2 * span1L / 3, sideYOfset + 50 + 50), GLib.GDrawing.GElement.GCoordinateSystem.World)
                propDim.DimText = ProjectManager.Project.ComdeckStructure.Span.PropWidth & " mm"
                propDim.Update(True)
                propDim.Draggable = False
                propDim.Pickable = False
            End If

        End If


        ' A line from (span4L, 5) to (span4L + 100, 5), which is x = 400–500 for the usual 400
        ' run. It is added to the layer but kept hidden.
        Dim mainLine As GLib.GDrawing.GElement.GLine = GLib.GDrawing.GElement.GLine.CreateLine()
        mainLayer.AddChild(mainLine)
        mainLine.SetStartPoint(span4L, 5, GLib.GDrawing.GElement.GCoordinateSystem.World)
        mainLine.SetEndPoint(span4L + 100, 5, GLib.GDrawing.GElement.GCoordinateSystem.World)
        mainLine.Visible = False

        DrawingCanvas.ShowAxes(False)
        DrawingCanvas.ZoomToFit()
        DrawingCanvas.AutoZoomToFitOnResize = True

        editor.Dock = DockStyle.Fill
        AddEvents()
    End Sub
    ''' <summary>
    ''' For Click, MouseMove and MouseLeave, Delegate.Remove drops an existing delegate to the same
    ''' method on this instance, because delegates compare equal by target and method.
    ''' Delegate.Combine then appends a fresh one, so each handler stays subscribed once however
    ''' often the graph is redrawn.
    ''' </summary>
    Private Sub AddEvents()
        DrawingCanvas.InputEventManager.Click = DirectCast([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.Click, New GLib.GDrawing.ClickDelegate(AddressOf OnCanvasClick)), New GLib.GDrawing.ClickDelegate(AddressOf OnCanvasClick)), GLib.GDrawing.ClickDelegate)
        DrawingCanvas.InputEventManager.MouseMove = DirectCast([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.MouseMove, New GLib.GDrawing.MouseMoveDelegate(AddressOf OnCanvasMouseMove)), New GLib.GDrawing.MouseMoveDelegate(AddressOf OnCanvasMouseMove)), GLib.GDrawing.MouseMoveDelegate)
        DrawingCanvas.InputEventManager.MouseLeave = DirectCast([Delegate].Combine([Delegate].Remove(DrawingCanvas.InputEventManager.MouseLeave, New GLib.GDrawing.MouseLeaveDelegate(AddressOf onCanvasMouseLeave)), New GLib.GDrawing.MouseLeaveDelegate(AddressOf onCanvasMouseLeave)), GLib.GDrawing.MouseLeaveDelegate)
    End Sub
    ''' <summary>
    ''' Highlights a hovered span or support-width dimension in red and shows a hand cursor. Only
    ''' suppWidthDim, side1Dim and side2Dim respond, so side3Dim and the prop dimensions never
    ''' change colour. Leaving the canvas restores black.
    ''' </summary>
    Private Sub OnCanvasMouseMove(ByVal sender As Object, ByVal e As GLib.GDrawing.GInputEventArgs)
        Dim mouseElement As GLib.GDrawing.GElement.GElementBase = e.PickedElement
        ' Or evaluates all three tests. If nothing is picked and side2Dim has never been created,
        ' Nothing Is Nothing matches. The guard below then finds LinearDim is Nothing and exits,
        ' leaving the cursor as it was.
        If (mouseElement Is suppWidthDim) Or (mouseElement Is side1Dim) Or (mouseElement Is side2Dim) Then
            Dim LinearDim As SciGDimLinear
            ' An implicit narrowing from GElementBase, which works because the picked element was
            ' just matched to one of the SciGDimLinear fields.
            LinearDim = mouseElement
            If LinearDim Is Nothing Then Exit Sub
            LinearDim.TextBrush = Brushes.Red
            LinearDim.Pen = Pens.Red
            Me.Cursor = Cursors.Hand
        Else
            ' Any other element, or none, restores the arrow cursor on this control.
            Me.Cursor = Cursors.Arrow
        End If

    End Sub
    ''' <summary>
    ''' Undoes the red highlight from OnCanvasMouseMove on the same three dimensions and does not
    ''' touch the cursor. The Nothing guard covers the same case where nothing is picked and
    ''' side2Dim is Nothing.
    ''' </summary>
    Private Sub onCanvasMouseLeave(ByVal sender As Object, ByVal e As GLib.GDrawing.GInputEventArgs)
        Dim mouseElement As GLib.GDrawing.GElement.GElementBase = e.PickedElement
        If (mouseElement Is suppWidthDim) Or (mouseElement Is side1Dim) Or (mouseElement Is side2Dim) Then
            Dim LinearDim As SciGDimLinear
            LinearDim = mouseElement
            If LinearDim Is Nothing Then Exit Sub
            LinearDim.TextBrush = Brushes.Black
            LinearDim.Pen = Pens.Black
        End If
    End Sub
    Private Sub OnCanvasClick(ByVal sender As Object, ByVal e As GLib.GDrawing.GInputEventArgs)
        ' suppWidthDim and side1Dim are always assigned by either drawing method before AddEvents
        ' attaches this handler, so their tests need no Nothing check.
        If e.PickedElement Is suppWidthDim Then
            RaiseEvent SetFocus("suppWidth")
        ElseIf e.PickedElement Is side1Dim Then
            RaiseEvent SetFocus("side1")
        ElseIf e.PickedElement IsNot Nothing AndAlso e.PickedElement Is side2Dim Then
            ' The key follows the label logic. When the span type is not 2 (three equal spans in
            ' either drawing), the second dimension shows Span1, so its click focuses "side1".
            ' Only spanType 2 maps it to "side2".
            If ProjectManager.Project.ComdeckStructure.Span.SpanType <> 2 Then
                RaiseEvent SetFocus("side1")
            Else
                RaiseEvent SetFocus("side2")
            End If

        End If
    End Sub
End Class
