' Stand-in for the maker's GLib drawing editor, which can't be had here: a host control that shows
' either a drawing canvas or a graph canvas, plus the point type both use.
Namespace GLib
    Public Structure Vector3
        Public X, Y, Z As Double

        Public Sub New(x As Double, y As Double, Optional z As Double = 0)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Enum EditorType
        Drawing
        Graph
    End Enum

    Public Class GEditor
        Inherits UserControl

        Private kind As EditorType
        Public ReadOnly Property DrawingCanvas As New GDrawing.GDrawingCanvas With {.Dock = DockStyle.Fill}
        Public ReadOnly Property GraphCanvas As New GGraph.GGraphCanvas With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(DrawingCanvas)
        End Sub

        Public Property EditorType As EditorType
            Get
                Return kind
            End Get
            Set(value As EditorType)
                kind = value
                Controls.Clear()
                Controls.Add(If(value = EditorType.Graph, CType(GraphCanvas, Control), DrawingCanvas))
            End Set
        End Property
    End Class
End Namespace
