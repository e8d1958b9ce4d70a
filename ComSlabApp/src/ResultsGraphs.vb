' Builds three line graphs, for bending moment, shear and deflection, from samples 1 to 51 of the
' result arrays. Each sample is plotted against the matching Position entry, and each x axis runs
' from 0 to the governing span. showGraph creates a fresh editor on every call and adds the three
' graph items in order. It then makes that editor this control's only child, disposing whatever
' was shown before.
Imports GLib
Imports GLib.GGraph
Imports ComSlabController

''' <summary>
''' Shows bending moment, shear and deflection diagrams from the PRISAVIAManager.PrisaviaProject results,
''' plotted against position along the span.
''' </summary>
Public Class ResultsGraphs : Inherits UserControl

    Dim editor As GEditor
    Dim DrawingCanvas As GDrawing.GDrawingCanvas

    Public Sub showGraph()
        editor = New GEditor()
        DrawingCanvas = editor.DrawingCanvas

        editor.EditorType = EditorType.Graph


        '------moment graph-----
        Dim moment_graphItem As GGraph.GGraphItem = editor.GraphCanvas.CreateGraphItem()
        Dim moment_list As New List(Of GLib.Vector3)

        ' Each sample becomes a Vector3 with the position as X and the moment, converted to
        ' Single, as Y. A sample whose lookup or conversion throws is skipped, so the curve can
        ' hold fewer than 51 points.
        For i As Integer = 1 To 51 Step 1
            Try

                moment_list.Add(New GLib.Vector3(
                PRISAVIAManager.PrisaviaProject.Position(i), (CSng(PRISAVIAManager.PrisaviaProject.tM(i)))))
            Catch ex As Exception

            End Try
        Next

        moment_graphItem.SetTitleInfo(" Bending Moment Diagram", New Font("Microsoft Sans Serif", 18), Color.Black, True)
        ' --------------------------------------------------------------------
        Dim _xAxisInfo As GGraphItem.GAxisInfo = New GGraphItem.GAxisInfo()
        _xAxisInfo.Axis = GGraphItem.GGraphAxis.xAxis
        _xAxisInfo.Text = "m"
        _xAxisInfo.MinScale = 0
        Dim span As Double = 0
        ' The span rule matches the loading drawing: SpanType 2 takes the larger of Span1 and
        ' Span2, and every other type takes Span1. This becomes the right end of the x axis.
        If ProjectManager.Project.ComdeckStructure.Span.SpanType = 2 Then
            span = Math.Max(ProjectManager.Project.ComdeckStructure.Span.Span1, ProjectManager.Project.ComdeckStructure.Span.Span2)
        Else
            span = ProjectManager.Project.ComdeckStructure.Span.Span1
        End If
        _xAxisInfo.MaxScale = span
        _xAxisInfo.IsMinorStepVisible = False
        ' --------------------------------------------------------------------
        Dim _yAxisInfo As GGraphItem.GAxisInfo = New GGraphItem.GAxisInfo()
        _yAxisInfo.Axis = GGraphItem.GGraphAxis.yAxis
        _yAxisInfo.Text = "kNm"
        _yAxisInfo.IsMinorStepVisible = False
        moment_graphItem.SetAxisInfo(_xAxisInfo)
        moment_graphItem.SetAxisInfo(_yAxisInfo)

        Dim pattern_moment As GGraphCanvas.GFill = New GGraphCanvas.GFill _
        (New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Vertical, Color.Black, Color.Transparent))

        Dim moment_curve As GGraphItem.GCurveInfo = New GGraphItem.GCurveInfo()
        moment_curve.Data = moment_list.ToArray()
        moment_curve.Symbol = GGraphItem.GSymbolShape.None
        moment_curve.CurveLineWidth = 2


        moment_graphItem.AddCurve(moment_curve)

        moment_graphItem.ChartBackgorund = New GGraphCanvas.GFill(Color.White, Color.LightGoldenrodYellow, 45)
        moment_graphItem.Backgorund = New GGraphCanvas.GFill(Color.White, Color.White, 45)

        moment_graphItem.GraphDimensionScale = 6
        editor.GraphCanvas.AddGraphItem(moment_graphItem)

        '------shear graph------
        Dim shear_graphItem As GGraph.GGraphItem = editor.GraphCanvas.CreateGraphItem()
        Dim shear_list As New List(Of GLib.Vector3)

        ' Shear samples come from tV over the same 51 indices, and any sample that throws is
        ' skipped in the same way.
        For i As Integer = 1 To 51 Step 1
            Try
                shear_list.Add(New GLib.Vector3(PRISAVIAManager.PrisaviaProject.Position(i),
                               (CSng(PRISAVIAManager.PrisaviaProject.tV(i)))))

            Catch ex As Exception

            End Try
        Next

        shear_graphItem.SetTitleInfo(" Shear Diagram", New Font("Microsoft Sans Serif", 18), Color.Black, True)
        _xAxisInfo = New GGraphItem.GAxisInfo()
        _xAxisInfo.Axis = GGraphItem.GGraphAxis.xAxis
        _xAxisInfo.Text = "m"
        _xAxisInfo.MinScale = 0

        ' The span is recomputed from the same project values, so this axis ends where the moment
        ' axis does.
        If ProjectManager.Project.ComdeckStructure.Span.SpanType = 2 Then
            span = Math.Max(ProjectManager.Project.ComdeckStructure.Span.Span1, ProjectManager.Project.ComdeckStructure.Span.Span2)
        Else
            span = ProjectManager.Project.ComdeckStructure.Span.Span1
        End If
        _xAxisInfo.MaxScale = span
        _xAxisInfo.IsMinorStepVisible = False
        _yAxisInfo = New GGraphItem.GAxisInfo()
        _yAxisInfo.Axis = GGraphItem.GGraphAxis.yAxis
        _yAxisInfo.Text = "kN"
        _yAxisInfo.IsMinorStepVisible = False
        shear_graphItem.SetAxisInfo(_xAxisInfo)
        shear_graphItem.SetAxisInfo(_yAxisInfo)

        Dim pattern_shear As GGraphCanvas.GFill = New GGraphCanvas.GFill _
       (Color.Transparent, Color.Red, 45)
        Dim shear_curve As GGraphItem.GCurveInfo = New GGraphItem.GCurveInfo()
        shear_curve.Data = shear_list.ToArray()
        shear_curve.Symbol = GGraphItem.GSymbolShape.None
        shear_curve.CurveLineWidth = 2
        shear_graphItem.AddCurve(shear_curve)

        shear_graphItem.ChartBackgorund = New GGraphCanvas.GFill(Color.White, Color.LightGoldenrodYellow, 45)
        shear_graphItem.Backgorund = New GGraphCanvas.GFill(Color.White, Color.White, 45)

        shear_graphItem.GraphDimensionScale = 6
        editor.GraphCanvas.AddGraphItem(shear_graphItem)

        '------deflection graph--------
        Dim deflection_graphItem As GGraph.GGraphItem = editor.GraphCanvas.CreateGraphItem()
        Dim deflection_list As New List(Of GLib.Vector3)

        ' Deflection samples come from DefT, plotted in mm on the y axis. A failing sample is
        ' again dropped, not zeroed.
        For i As Integer = 1 To 51 Step 1
            Try
                deflection_list.Add(New GLib.Vector3(PRISAVIAManager.PrisaviaProject.Position(i),
                                    (CSng(PRISAVIAManager.PrisaviaProject.DefT(i)))))

            Catch ex As Exception

            End Try
        Next

        deflection_graphItem.SetTitleInfo(" Deflection Diagram", New Font("Microsoft Sans Serif", 18), Color.Black, True)
        _xAxisInfo = New GGraphItem.GAxisInfo()
        _xAxisInfo.Axis = GGraphItem.GGraphAxis.xAxis
        _xAxisInfo.Text = "m"
        _xAxisInfo.MinScale = 0

        If ProjectManager.Project.ComdeckStructure.Span.SpanType = 2 Then
            span = Math.Max(ProjectManager.Project.ComdeckStructure.Span.Span1, ProjectManager.Project.ComdeckStructure.Span.Span2)
        Else
            span = ProjectManager.Project.ComdeckStructure.Span.Span1
        End If
        _xAxisInfo.MaxScale = span
        _xAxisInfo.IsMinorStepVisible = False
        _yAxisInfo = New GGraphItem.GAxisInfo()
        _yAxisInfo.Axis = GGraphItem.GGraphAxis.yAxis
        _yAxisInfo.Text = "mm"
        _yAxisInfo.IsMinorStepVisible = False
        deflection_graphItem.SetAxisInfo(_xAxisInfo)
        deflection_graphItem.SetAxisInfo(_yAxisInfo)

        Dim pattern_deflection As GGraphCanvas.GFill = New GGraphCanvas.GFill _
       (New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Vertical, Color.Black, Color.Transparent))
        Dim defelction_curve As GGraphItem.GCurveInfo = New GGraphItem.GCurveInfo()
        defelction_curve.Data = deflection_list.ToArray()
        defelction_curve.Symbol = GGraphItem.GSymbolShape.None
        defelction_curve.CurveLineWidth = 2
        deflection_graphItem.AddCurve(defelction_curve)

        deflection_graphItem.ChartBackgorund = New GGraphCanvas.GFill(Color.White, Color.LightGoldenrodYellow, 45)
        deflection_graphItem.Backgorund = New GGraphCanvas.GFill(Color.White, Color.White, 45)

        deflection_graphItem.GraphDimensionScale = 6
        editor.GraphCanvas.AddGraphItem(deflection_graphItem)


        ' The three items added above are arranged in a 1 by 3 grid, with zoom and the context
        ' menu turned off.
        editor.GraphCanvas.SetLayout(1, 3)
        editor.GraphCanvas.IsEnableZoom = False

        editor.GraphCanvas.IsShowContextMenu = False

        editor.GraphCanvas.Update()

        ' The old children are copied into an array before clearing, because disposing them while
        ' iterating Controls would change the collection under the loop. On the first call Count
        ' is 0, so the array is empty and nothing is disposed. Afterwards the new editor is the
        ' only child.
        Dim oldControls(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(oldControls, 0)
        Me.Controls.Clear()
        For Each oldControl As Control In oldControls
            oldControl.Dispose()
        Next
        Me.Controls.Add(editor)
        editor.Dock = DockStyle.Fill

        DrawingCanvas.ShowAxes(False)
    End Sub
End Class
