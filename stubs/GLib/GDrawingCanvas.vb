' Stand-in for the maker's GLib drawing canvas, which can't be had here: draws the added elements
' with GDI+ (world units, Y down), zoomed to fit the control, and reports the element under the
' mouse through the input event manager's delegates.
Imports GLib.GDrawing.GElement

Namespace GLib.GDrawing
    Public Delegate Sub ClickDelegate(sender As Object, e As GInputEventArgs)
    Public Delegate Sub MouseMoveDelegate(sender As Object, e As GInputEventArgs)
    Public Delegate Sub MouseLeaveDelegate(sender As Object, e As GInputEventArgs)

    Public Class GInputEventArgs
        Inherits EventArgs
        Public ReadOnly Property PickedElement As GElementBase

        Public Sub New(picked As GElementBase)
            PickedElement = picked
        End Sub
    End Class

    Public Class GInputEventManager
        Public Click As ClickDelegate
        Public MouseMove As MouseMoveDelegate
        Public MouseLeave As MouseLeaveDelegate
        Public KeyDown As [Delegate]
    End Class

    Public Class GDrawingCanvas
        Inherits Control

        Private ReadOnly root As New GLayer
        Private zoom As Single = 1
        Private org As PointF
        Private axes As Boolean = True
        Private hover, hoverChild As GElementBase
        Private seen As Integer = -1
        Public Property AutoZoomToFitOnResize As Boolean
        Public ReadOnly Property InputEventManager As New GInputEventManager

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        Public Sub AddChild(e As GElementBase)
            root.AddChild(e)
        End Sub

        Public Sub RemoveChild(e As GElementBase)
            root.RemoveChild(e)
        End Sub

        Public Sub ShowAxes(show As Boolean)
            axes = show
            Invalidate()
        End Sub

        Public Sub ZoomToFit()
            Dim b = root.GetBounds()
            Dim w = ClientSize.Width - 40, h = ClientSize.Height - 40
            If b = RectangleF.Empty OrElse w <= 0 OrElse h <= 0 Then Return
            zoom = Math.Min(w / Math.Max(b.Width, 0.001F), h / Math.Max(b.Height, 0.001F))
            org = New PointF(ClientSize.Width / 2.0F - (b.X + b.Width / 2) * zoom, ClientSize.Height / 2.0F - (b.Y + b.Height / 2) * zoom)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            seen = GElementBase.Version
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TranslateTransform(org.X, org.Y)
            g.ScaleTransform(zoom, zoom)
            If axes Then
                Using p As New Pen(Color.LightGray, 1 / zoom)
                    g.DrawLine(p, -org.X / zoom, 0, (ClientSize.Width - org.X) / zoom, 0)
                    g.DrawLine(p, 0, -org.Y / zoom, 0, (ClientSize.Height - org.Y) / zoom)
                End Using
            End If
            root.Draw(g)
            g.ResetTransform()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If AutoZoomToFitOnResize Then ZoomToFit()
        End Sub

        ' Element changes made outside the mouse handlers are shown once the application is idle.
        Private Sub OnIdle(sender As Object, e As EventArgs)
            If seen <> GElementBase.Version Then
                seen = GElementBase.Version
                Invalidate()
            End If
        End Sub

        Private Function PickAt(pt As Point, ByRef child As GElementBase) As GElementBase
            Return root.Pick(New PointF((pt.X - org.X) / zoom, (pt.Y - org.Y) / zoom), 4 / zoom, child)
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim child As GElementBase = Nothing
            Dim el = PickAt(e.Location, child)
            Dim changed = el IsNot hover OrElse child IsNot hoverChild
            If changed Then LeaveHover()
            hover = el : hoverChild = child
            If el IsNot Nothing Then el.SelectChild(child)
            InputEventManager.MouseMove?.Invoke(Me, New GInputEventArgs(el))
            If changed Then Invalidate()
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            LeaveHover()
            hover = Nothing
            Invalidate()
        End Sub

        Private Sub LeaveHover()
            If hover IsNot Nothing Then InputEventManager.MouseLeave?.Invoke(Me, New GInputEventArgs(hover))
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim child As GElementBase = Nothing
            Dim el = PickAt(e.Location, child)
            If el IsNot Nothing Then el.SelectChild(child)
            InputEventManager.Click?.Invoke(Me, New GInputEventArgs(el))
            Invalidate()
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            AddHandler Application.Idle, AddressOf OnIdle
        End Sub

        Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
            RemoveHandler Application.Idle, AddressOf OnIdle
            MyBase.OnHandleDestroyed(e)
        End Sub
    End Class
End Namespace
