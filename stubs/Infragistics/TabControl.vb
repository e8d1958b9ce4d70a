' Stand-in for the Infragistics UltraWinTabControl, which can't be had here. The control draws a row
' of tabs above its pages and shows the selected tab's page; selecting asks SelectedTabChanging
' first (Cancel keeps the current tab) and disabled tabs can't be clicked.
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinTabControl
    Public Enum UltraTabControlStyle
        [Default]
        VisualStudio2005
        WindowsVista
    End Enum

    Public Enum ViewStyle
        [Default]
        Office2007
    End Enum

    Public Class SelectedTabChangingEventArgs
        Inherits CancelEventArgs

        Friend Sub New(tab As UltraTab)
            Me.Tab = tab
        End Sub

        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class UltraTabPageControl
        Inherits Panel
        Private t As UltraTab

        Public ReadOnly Property Tab As UltraTab
            Get
                Return t
            End Get
        End Property

        Friend Sub SetTab(tab As UltraTab)
            t = tab
        End Sub

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            Parent?.Invalidate()
        End Sub
    End Class

    Public Class UltraTabSharedControlsPage
        Inherits Panel
    End Class

    Public Class UltraTab
        Friend Owner As UltraTabControl
        Private pg As UltraTabPageControl, en As Boolean = True, txt As String
        Private app As New Appearance, act As New Appearance

        Public Property FixedWidth As Integer

        Public Property Text As String
            Get
                Return txt
            End Get
            Set(value As String)
                txt = value : Owner?.Invalidate()
            End Set
        End Property

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = If(value, New Appearance) : Owner?.Invalidate()
            End Set
        End Property

        Public Property ActiveAppearance As Appearance
            Get
                Return act
            End Get
            Set(value As Appearance)
                act = If(value, New Appearance) : Owner?.Invalidate()
            End Set
        End Property

        Public Property TabPage As UltraTabPageControl
            Get
                Return pg
            End Get
            Set(value As UltraTabPageControl)
                pg = value
                pg?.SetTab(Me)
            End Set
        End Property

        ' A tab is enabled with its page, so enabling the page enables the tab.
        Public Property Enabled As Boolean
            Get
                Return If(pg Is Nothing, en, pg.Enabled)
            End Get
            Set(value As Boolean)
                en = value
                If pg IsNot Nothing Then pg.Enabled = value
                Owner?.Invalidate()
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.SelectedTab Is Me
            End Get
            Set(value As Boolean)
                If value AndAlso Owner IsNot Nothing Then Owner.SelectedTab = Me
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return If(Owner Is Nothing, -1, Owner.Tabs.IndexOf(Me))
            End Get
        End Property
    End Class

    Public Class UltraTabControl
        Inherits Control
        Implements ISupportInitialize
        Private Const HeaderHeight = 21
        Private sel As UltraTab, app, activeApp As Appearance

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
            ' The tab list takes each tab's text as its key here, whereas Infragistics tabs carry
            ' a Key of their own.
            Tabs = New KeyedList(Of UltraTab)(Function(t) t.Text, AddressOf SyncPages)
            app = Attach(Nothing, Nothing, Me)
            activeApp = New Appearance
        End Sub

        Public ReadOnly Property Tabs As KeyedList(Of UltraTab)
        Public ReadOnly Property TabPageMargins As New Margins
        ''' <summary>
        ''' A shared controls page is never shown here, because SyncPages hides every child that is
        ''' not the selected tab's page; in Infragistics its controls appear on every tab.
        ''' </summary>
        Public Property SharedControlsPage As UltraTabSharedControlsPage
        ''' <summary>
        ''' Style and ViewStyle are ignored, so tabs are always drawn as plain rectangles, unlike
        ''' Infragistics, which draws each style in its own way.
        ''' </summary>
        Public Property Style As UltraTabControlStyle
        Public Property ViewStyle As ViewStyle

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Property ActiveTabAppearance As Appearance
            Get
                Return activeApp
            End Get
            Set(value As Appearance)
                activeApp = If(value, New Appearance) : Invalidate()
            End Set
        End Property

        Public Event SelectedTabChanging(sender As Object, e As SelectedTabChangingEventArgs)

        Public Property SelectedTab As UltraTab
            Get
                Return sel
            End Get
            Set(value As UltraTab)
                If value Is sel Then Return
                Dim e As New SelectedTabChangingEventArgs(value)
                RaiseEvent SelectedTabChanging(Me, e)
                If e.Cancel Then Return
                sel = value
                SyncPages()
            End Set
        End Property

        Public Property ActiveTab As UltraTab
            Get
                Return SelectedTab
            End Get
            Set(value As UltraTab)
                SelectedTab = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            SyncPages()
        End Sub

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim m = TabPageMargins
                Return New Rectangle(m.Left, HeaderHeight + m.Top, Math.Max(0, Width - m.Left - m.Right),
                                     Math.Max(0, Height - HeaderHeight - m.Top - m.Bottom))
            End Get
        End Property

        ' Only the selected tab's page is shown; the first tab is selected (silently) to begin with.
        Private Sub SyncPages()
            For Each t In Tabs
                t.Owner = Me
            Next
            If sel Is Nothing AndAlso Tabs.Count > 0 Then sel = Tabs(0)
            For Each c As Control In Controls
                Dim pg = TryCast(c, UltraTabPageControl)
                If pg IsNot Nothing Then pg.Dock = DockStyle.Fill
                c.Visible = pg IsNot Nothing AndAlso sel IsNot Nothing AndAlso pg.Tab Is sel
            Next
            PerformLayout()
            Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            SyncPages()
        End Sub

        Private Function TabBounds() As List(Of Rectangle)
            Dim r As New List(Of Rectangle), x = 2
            Using g = CreateGraphics()
                For Each t In Tabs
                    Dim w = If(t.FixedWidth > 0, t.FixedWidth, TextRenderer.MeasureText(g, t.Text, Font).Width + 16)
                    r.Add(New Rectangle(x, 2, w, HeaderHeight - 2))
                    x += w
                Next
            End Using
            Return r
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r = TabBounds()
            For i = 0 To Tabs.Count - 1
                Dim t = Tabs(i), active = t Is sel
                Dim a = If(active, t.ActiveAppearance, t.Appearance)
                Dim back = If(active AndAlso Not activeApp.BackColor.IsEmpty, activeApp.BackColor, If(a.BackColor.IsEmpty, t.Appearance.BackColor, a.BackColor))
                If back.IsEmpty OrElse back.A = 0 Then back = If(active, SystemColors.Window, SystemColors.Control)
                Dim fore = If(Not t.Enabled, SystemColors.GrayText, If(a.ForeColor.IsEmpty, ForeColor, a.ForeColor))
                Dim rc = r(i)
                If active Then rc.Inflate(0, 2) : rc.Height -= 2
                Using b As New SolidBrush(back)
                    e.Graphics.FillRectangle(b, rc)
                End Using
                e.Graphics.DrawRectangle(SystemPens.ControlDark, rc)
                Dim f = a.FontFor(Font)
                TextRenderer.DrawText(e.Graphics, t.Text, f, rc, fore, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
                If f IsNot Font Then f.Dispose()
            Next
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, HeaderHeight, Width, HeaderHeight)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim r = TabBounds()
            For i = 0 To r.Count - 1
                If r(i).Contains(e.Location) AndAlso Tabs(i).Enabled Then SelectedTab = Tabs(i)
            Next
        End Sub
    End Class
End Namespace
