' Stand-in for the Infragistics Misc controls (label, button, group box, panel) and the tooltip
' manager, which can't be had here. They are the Windows Forms controls with the appearance settings
' the UI gives them.

Namespace Infragistics.Win.Misc
    Public Enum GroupBoxBorderStyle
        [Default]
        HeadingWithBorderAndStrongBackground
        IBeam
        RectangularSolid
    End Enum

    Public Enum GroupBoxViewStyle
        [Default]
    End Enum

    Public Class UltraButton
        Inherits Button
    End Class

    Public Class UltraLabel
        Inherits Label
        Private app As Appearance, inner, outer As UIElementBorderStyle

        Public Sub New()
            app = Attach(Nothing, Nothing, Me)
        End Sub

        Public Property UseAppStyling As Boolean = True

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Property BorderStyleInner As UIElementBorderStyle
            Get
                Return inner
            End Get
            Set(value As UIElementBorderStyle)
                inner = value : SyncBorder()
            End Set
        End Property

        Public Property BorderStyleOuter As UIElementBorderStyle
            Get
                Return outer
            End Get
            Set(value As UIElementBorderStyle)
                outer = value : SyncBorder()
            End Set
        End Property

        ' Horizontal and vertical space around the text.
        Public Shadows Property Padding As Size
            Get
                Return New Size(MyBase.Padding.Left, MyBase.Padding.Top)
            End Get
            Set(value As Size)
                MyBase.Padding = New Padding(value.Width, value.Height, value.Width, value.Height)
            End Set
        End Property

        ' The text is drawn even where the label is shorter than a line (the designer sizes some so).
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim bit = CInt(Math.Log(TextAlign, 2))
            Dim near = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}
            Using fmt As New StringFormat() With {.Alignment = near(bit Mod 4), .LineAlignment = near(bit \ 4)}, b As New SolidBrush(If(Enabled, ForeColor, SystemColors.GrayText))
                Dim p = MyBase.Padding
                e.Graphics.DrawString(Text, Font, b, New RectangleF(p.Left, p.Top, ClientSize.Width - p.Horizontal, ClientSize.Height - p.Vertical), fmt)
            End Using
        End Sub

        Private Sub SyncBorder()
            Dim drawn = {inner, outer}.Any(Function(b) b <> UIElementBorderStyle.Default AndAlso b <> UIElementBorderStyle.None)
            BorderStyle = If(drawn, System.Windows.Forms.BorderStyle.FixedSingle, System.Windows.Forms.BorderStyle.None)
        End Sub
    End Class

    Public Class UltraGroupBox
        Inherits GroupBox
        Implements ISupportInitialize
        Private app As Appearance

        Public Sub New()
            app = Attach(Nothing, Nothing, Me)
        End Sub

        ''' <summary>
        ''' BorderStyle and ViewStyle are only stored, so the box always draws as a plain GroupBox,
        ''' whereas Infragistics draws the chosen border and heading style.
        ''' </summary>
        Public Property BorderStyle As GroupBoxBorderStyle
        Public Property ViewStyle As GroupBoxViewStyle
        Public Property UseAppStyling As Boolean = True

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' A panel whose child controls go in ClientArea; a two-colour appearance is drawn as a gradient.
    Public Class UltraPanel
        Inherits Panel
        Private app As Appearance, border As UIElementBorderStyle

        Public Sub New()
            ClientArea = New Panel() With {.Dock = DockStyle.Fill, .BackColor = Color.Transparent}
            Controls.Add(ClientArea)
            app = Attach(Nothing, Nothing, Me)
        End Sub

        Public ReadOnly Property ClientArea As Panel

        ' The client area takes the panel's size at once, even while layout is suspended, so that
        ' the controls the designer placed in it are anchored to the panel's designed size.
        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            ClientArea.Bounds = DisplayRectangle
            MyBase.OnSizeChanged(e)
        End Sub

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
                Invalidate()
            End Set
        End Property

        Public Shadows Property BorderStyle As UIElementBorderStyle
            Get
                Return border
            End Get
            Set(value As UIElementBorderStyle)
                border = value
                MyBase.BorderStyle = If(value = UIElementBorderStyle.Default OrElse value = UIElementBorderStyle.None,
                                        System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            Dim c2 = app.BackColor2
            If app.BackGradientStyle = GradientStyle.Default OrElse app.BackGradientStyle = GradientStyle.None OrElse
                    c2.IsEmpty OrElse ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then
                MyBase.OnPaintBackground(e)
                Return
            End If
            ' Any gradient style but Horizontal is drawn here as a vertical gradient, whereas
            ' Infragistics draws each of its gradient styles in its own direction or shape.
            Dim mode = If(app.BackGradientStyle = GradientStyle.Horizontal, Drawing2D.LinearGradientMode.Horizontal, Drawing2D.LinearGradientMode.Vertical)
            Using b As New Drawing2D.LinearGradientBrush(ClientRectangle, BackColor, c2, mode)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinToolTip
    ''' <summary>
    ''' This stub shows no tooltips and only joins the container, whereas the Infragistics manager
    ''' displays the tooltips set for the controls it manages.
    ''' </summary>
    Public Class UltraToolTipManager
        Inherits Component

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property ContainingControl As ContainerControl
    End Class
End Namespace
