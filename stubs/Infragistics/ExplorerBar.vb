' Stand-in for the Infragistics UltraWinExplorerBar, which can't be had here. The bar lays its visible
' groups out in ColumnCount columns (a group spans ColumnsSpanned of them), each as a drawn header
' over its container control; hidden groups and their containers are left out. It scrolls when tall.
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinExplorerBar
    Public Enum AnimationSpeed
        [Default]
        UltraFast
    End Enum

    Public Enum GroupStyle
        [Default]
        ControlContainer
        Office2010
        SmartTagPanel2007
    End Enum

    Public Enum UltraExplorerBarViewStyle
        [Default]
        Office2007
        Office2010
        OutlookExpress
    End Enum

    Public Class GroupAppearances
        Public Property ActiveAppearance As New Appearance
        Public Property ActiveHeaderAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property HeaderHotTrackAppearance As New Appearance
    End Class

    Public Class GroupSettings
        Public ReadOnly Property AppearancesLarge As New GroupAppearances
        Public ReadOnly Property ItemAreaOuterMargins As New Margins
        Public Property Style As GroupStyle
        Public Property BorderStyleItemArea As UIElementBorderStyle
        Public Property ContainerHeight As Integer
    End Class

    Public Class UltraExplorerBarContainerControl
        Inherits Panel
    End Class

    Public Class UltraExplorerBarGroup
        Friend Owner As UltraExplorerBar
        Private vis As Boolean = True

        Public Property Key As String
        Public Property Text As String
        Public Property ColumnsSpanned As Integer = 1
        Public Property Container As UltraExplorerBarContainerControl
        Public ReadOnly Property Settings As New GroupSettings

        Public Property Visible As Boolean
            Get
                Return vis
            End Get
            Set(value As Boolean)
                vis = value
                Owner?.PerformLayout()
            End Set
        End Property
    End Class

    Public Class UltraExplorerBar
        Inherits Panel
        Implements ISupportInitialize
        Private Const HeaderHeight = 24
        Private ReadOnly headers As New List(Of KeyValuePair(Of Rectangle, UltraExplorerBarGroup))
        Private app As Appearance

        Public Sub New()
            Groups = New KeyedList(Of UltraExplorerBarGroup)(Function(g) g.Key, AddressOf PerformLayout)
            AutoScroll = True
            DoubleBuffered = True
            app = Attach(Nothing, Nothing, Me)
        End Sub

        Public ReadOnly Property Groups As KeyedList(Of UltraExplorerBarGroup)
        Public ReadOnly Property GroupSettings As New GroupSettings
        Public ReadOnly Property Margins As New Margins
        Public Property ColumnCount As Integer = 1
        Public Property GroupSpacing As Integer
        ''' <summary>
        ''' AnimationSpeed, ViewStyle, BorderStyle and UseOsThemes are stored here but nothing reads
        ''' them, so they change nothing on screen, unlike Infragistics, where the view style and
        ''' border set the bar's look.
        ''' </summary>
        Public Property AnimationSpeed As AnimationSpeed
        Public Shadows Property BorderStyle As UIElementBorderStyle
        Public Property UseOsThemes As DefaultableBoolean
        Public Property ViewStyle As UltraExplorerBarViewStyle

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
            PerformLayout()
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            MyBase.OnLayout(e)
            headers.Clear()
            Dim cols = Math.Max(1, ColumnCount), sp = GroupSpacing
            Dim colW = (ClientSize.Width - Margins.Left - Margins.Right - (cols - 1) * sp) \ cols
            Dim x0 = Margins.Left + AutoScrollPosition.X, y = Margins.Top + AutoScrollPosition.Y
            Dim col = 0, rowH = 0
            For Each g In Groups
                g.Owner = Me
                If Not g.Visible Then
                    If g.Container IsNot Nothing Then g.Container.Visible = False
                    Continue For
                End If
                Dim span = Math.Min(Math.Max(1, g.ColumnsSpanned), cols)
                If col + span > cols Then y += rowH + sp : col = 0 : rowH = 0
                Dim gx = x0 + col * (colW + sp), gw = span * colW + (span - 1) * sp
                Dim h = If(g.Settings.ContainerHeight > 0, g.Settings.ContainerHeight, If(g.Container?.Height, 0))
                headers.Add(New KeyValuePair(Of Rectangle, UltraExplorerBarGroup)(New Rectangle(gx, y, gw, HeaderHeight), g))
                If g.Container IsNot Nothing Then
                    g.Container.SetBounds(gx + 1, y + HeaderHeight, Math.Max(0, gw - 2), h)
                    g.Container.Visible = True
                End If
                rowH = Math.Max(rowH, HeaderHeight + h)
                col += span
            Next
            Invalidate()
        End Sub

        ''' <summary>
        ''' Headers are only painted here: clicking one does not expand or collapse its group,
        ''' unlike Infragistics.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each kv In headers
                ' Every header takes the bar-level GroupSettings header appearance. A group's own
                ' Settings and its Style are never read here, unlike Infragistics, where a group's
                ' settings override the bar's.
                Dim a = GroupSettings.AppearancesLarge.HeaderAppearance
                Dim back = If(a.BackColor.IsEmpty, SystemColors.ActiveCaption, a.BackColor)
                Dim fore = If(a.ForeColor.IsEmpty, SystemColors.ActiveCaptionText, a.ForeColor)
                Using b As New SolidBrush(back)
                    e.Graphics.FillRectangle(b, kv.Key)
                End Using
                e.Graphics.DrawRectangle(SystemPens.ControlDark, New Rectangle(kv.Key.X, kv.Key.Y, kv.Key.Width - 1, kv.Key.Height + If(kv.Value.Container?.Height, 0)))
                Using bold As New Font(Font, FontStyle.Bold), f = a.FontFor(bold)
                    TextRenderer.DrawText(e.Graphics, kv.Value.Text, f, Rectangle.Inflate(kv.Key, -6, 0), fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                End Using
            Next
        End Sub
    End Class
End Namespace
