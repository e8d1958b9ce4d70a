' Stand-in for the Infragistics UltraWinToolbars manager and tools, which can't be had here. The
' manager builds a MenuStrip (main menu bar) and ToolStrips from its toolbars into the top dock area
' (or the form it docks in). Tools placed on toolbars and menus take their shared properties
' (caption, image, enabled, visible, checked) from the manager's tool of the same key.
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinToolbars
    Public Enum DockedPosition
        Top
        Bottom
        Left
        Right
    End Enum

    Public Enum DropDownArrowStyle
        [Default]
        None
    End Enum

    Public Enum StateButtonMenuDisplayStyle
        [Default]
        DisplayCheckmark
    End Enum

    Public Enum ToolbarStyle
        [Default]
        Office2007
    End Enum

    Public Enum ToolDisplayStyle
        [Default]
        ImageOnly
        ImageOnlyOnToolbars
    End Enum

    Public Class AppearancesSmall
        Public Property Appearance As New Appearance
    End Class

    Public Class InstanceProps
        Public Property IsFirstInGroup As Boolean
    End Class

    Public Class ToolbarSettings
        Public Property Appearance As New Appearance
        Public Property HotTrackAppearance As New Appearance
    End Class

    Public Class ToolbarsEventManager
        Public Property AllEventsEnabled As Boolean = True
    End Class

    ' Properties shared by every placement of a tool; changes show at once on the built items.
    Public Class SharedProps
        Friend ReadOnly Items As New List(Of ToolStripItem)
        Private cap As String = "", tip As String = "", en As Boolean = True, vis As Boolean = True
        Private chk As Boolean, ds As ToolDisplayStyle

        Public ReadOnly Property AppearancesSmall As New AppearancesSmall

        Public Property Caption As String
            Get
                Return cap
            End Get
            Set(value As String)
                cap = value : Sync()
            End Set
        End Property

        Public Property ToolTipText As String
            Get
                Return tip
            End Get
            Set(value As String)
                tip = value : Sync()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return en
            End Get
            Set(value As Boolean)
                en = value : Sync()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return vis
            End Get
            Set(value As Boolean)
                vis = value : Sync()
            End Set
        End Property

        ''' <summary>
        ''' Apply never reads DisplayStyle, so menu items always show image and text, whereas in
        ''' Infragistics ImageOnly shows the image alone.
        ''' </summary>
        Public Property DisplayStyle As ToolDisplayStyle
            Get
                Return ds
            End Get
            Set(value As ToolDisplayStyle)
                ds = value : Sync()
            End Set
        End Property

        Friend Property Checked As Boolean
            Get
                Return chk
            End Get
            Set(value As Boolean)
                chk = value : Sync()
            End Set
        End Property

        Private Sub Sync()
            For Each it In Items
                Apply(it)
            Next
        End Sub

        ' Menu items show image and text; toolbar items show their image alone when they have one.
        Friend Sub Apply(it As ToolStripItem)
            Dim img = TryCast(AppearancesSmall.Appearance?.Image, Image)
            it.Text = cap
            it.ToolTipText = tip
            it.Enabled = en
            it.Available = vis
            it.Image = img
            Dim mi = TryCast(it, ToolStripMenuItem)
            If mi IsNot Nothing Then
                mi.Checked = chk
                it.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
            Else
                If TypeOf it Is ToolStripButton Then DirectCast(it, ToolStripButton).Checked = chk
                it.DisplayStyle = If(img Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
            End If
        End Sub
    End Class

    Public MustInherit Class ToolBase
        Private ReadOnly own As New SharedProps
        Friend Root As ToolBase

        Protected Sub New(key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property InstanceProps As New InstanceProps

        Public ReadOnly Property SharedPropsInternal As SharedProps
            Get
                Return own
            End Get
        End Property

        Public ReadOnly Property SharedProps As SharedProps
            Get
                Return If(Root, Me).own
            End Get
        End Property
    End Class

    Public Class ButtonTool
        Inherits ToolBase

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class StateButtonTool
        Inherits ToolBase

        ''' <summary>
        ''' optionSetKey is ignored here, so each state button toggles on its own when clicked; in
        ''' Infragistics the buttons of one option set are exclusive, and checking one unchecks the
        ''' others.
        ''' </summary>
        Public Sub New(key As String, optionSetKey As String)
            MyBase.New(key)
        End Sub

        Public Property MenuDisplayStyle As StateButtonMenuDisplayStyle

        Public Property Checked As Boolean
            Get
                Return SharedProps.Checked
            End Get
            Set(value As Boolean)
                SharedProps.Checked = value
            End Set
        End Property
    End Class

    Public Class PopupMenuTool
        Inherits ToolBase

        Public Sub New(key As String)
            MyBase.New(key)
        End Sub

        Public Property DropDownArrowStyle As DropDownArrowStyle
        Public ReadOnly Property Tools As New KeyedList(Of ToolBase)(Function(t) t.Key)
    End Class

    Public Class UltraToolbar
        Public Sub New(key As String)
            Me.Key = key
        End Sub

        Public ReadOnly Property Key As String
        Public Property Text As String
        Public Property DockedColumn As Integer
        Public Property DockedRow As Integer
        ''' <summary>
        ''' Floating location and size are ignored and every toolbar is built docked at the top,
        ''' whereas Infragistics can float a toolbar at this place and size.
        ''' </summary>
        Public Property FloatingLocation As Point
        Public Property FloatingSize As Size
        Public Property IsMainMenuBar As Boolean
        Public ReadOnly Property Tools As New KeyedList(Of ToolBase)(Function(t) t.Key)

        Public ReadOnly Property NonInheritedTools As KeyedList(Of ToolBase)
            Get
                Return Tools
            End Get
        End Property
    End Class

    Public Class ToolEventArgs
        Inherits EventArgs

        Friend Sub New(tool As ToolBase)
            Me.Tool = tool
        End Sub

        Public ReadOnly Property Tool As ToolBase
    End Class

    Public Class ToolClickEventArgs
        Inherits ToolEventArgs

        Friend Sub New(tool As ToolBase)
            MyBase.New(tool)
        End Sub
    End Class

    Public Class UltraToolbarsDockArea
        Inherits Control
        Private pos As DockedPosition, mgr As UltraToolbarsManager

        Public Property DockedPosition As DockedPosition
            Get
                Return pos
            End Get
            Set(value As DockedPosition)
                pos = value
                Dock = {DockStyle.Top, DockStyle.Bottom, DockStyle.Left, DockStyle.Right}(value)
            End Set
        End Property

        Public Property ToolbarsManager As UltraToolbarsManager
            Get
                Return mgr
            End Get
            Set(value As UltraToolbarsManager)
                mgr?.Areas.Remove(Me)
                mgr = value
                mgr?.Areas.Add(Me)
            End Set
        End Property
    End Class

    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize
        Friend ReadOnly Areas As New List(Of UltraToolbarsDockArea)
        Private ReadOnly strips As New List(Of ToolStrip)
        Private ReadOnly bound As New List(Of SharedProps)
        Private initDepth As Integer

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public ReadOnly Property Tools As New KeyedList(Of ToolBase)(Function(t) t.Key)
        Public ReadOnly Property Toolbars As New KeyedList(Of UltraToolbar)(Function(t) t.Key)
        Public ReadOnly Property Appearance As New Appearance
        Public ReadOnly Property ToolbarSettings As New ToolbarSettings
        Public ReadOnly Property MenuSettings As New ToolbarSettings
        Public ReadOnly Property EventManager As New ToolbarsEventManager
        Public Property DockWithinContainer As Control
        Public Property DockWithinContainerBaseType As Type
        Public Property DesignerFlags As Integer
        Public Property Style As ToolbarStyle

        Public Event ToolClick(sender As Object, e As ToolClickEventArgs)
        Public Event AfterToolActivate(sender As Object, e As ToolEventArgs)
        Public Event AfterToolDeactivate(sender As Object, e As ToolEventArgs)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initDepth += 1
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initDepth = Math.Max(0, initDepth - 1)
            ' Strips are built only when the outermost EndInit runs, so toolbars or tools added
            ' later show nothing until another BeginInit/EndInit pair; Infragistics shows such
            ' changes at once.
            If initDepth = 0 Then Build()
        End Sub

        ' (Re)creates the strips: main menu bar first, then the other toolbars by docked row.
        Private Sub Build()
            For Each s In strips
                s.Parent?.Controls.Remove(s)
                s.Dispose()
            Next
            strips.Clear()
            For Each p In bound
                p.Items.Clear()
            Next
            bound.Clear()
            ' Only a top dock area is used here, whereas Infragistics also docks toolbars in
            ' bottom, left and right areas.
            Dim area = Areas.FirstOrDefault(Function(a) a.DockedPosition = DockedPosition.Top)
            Dim target As Control = If(area, DockWithinContainer)
            If target Is Nothing Then Return
            Dim height = 0
            For Each bar In Toolbars.OrderByDescending(Function(b) If(b.IsMainMenuBar, -1, b.DockedRow))
                Dim strip As ToolStrip = If(bar.IsMainMenuBar, New MenuStrip(), New ToolStrip())
                strip.Dock = DockStyle.Top
                strip.Text = bar.Text
                If Not Appearance.BackColor.IsEmpty Then strip.BackColor = Appearance.BackColor
                If Not ToolbarSettings.Appearance.ForeColor.IsEmpty Then strip.ForeColor = ToolbarSettings.Appearance.ForeColor
                AddItems(strip.Items, bar.Tools, Not bar.IsMainMenuBar)
                target.Controls.Add(strip)
                strips.Add(strip)
                height += strip.PreferredSize.Height
            Next
            If area IsNot Nothing Then area.Height = height
        End Sub

        Private Sub AddItems(items As ToolStripItemCollection, placed As IEnumerable(Of ToolBase), onBar As Boolean)
            For Each tool In placed
                Dim root = Tools.Find(tool.Key)
                tool.Root = If(root Is tool, Nothing, root)
                Dim it As ToolStripItem
                Dim pop = TryCast(If(root, tool), PopupMenuTool)
                If pop IsNot Nothing Then
                    Dim dd As ToolStripDropDownItem
                    If onBar Then
                        dd = New ToolStripDropDownButton() With {.ShowDropDownArrow = pop.DropDownArrowStyle <> DropDownArrowStyle.None}
                    Else
                        dd = New ToolStripMenuItem()
                    End If
                    AddItems(dd.DropDownItems, pop.Tools, False)
                    it = dd
                Else
                    it = If(onBar, CType(New ToolStripButton(), ToolStripItem), New ToolStripMenuItem())
                    Dim t = tool
                    AddHandler it.Click, Sub() OnClick(t)
                End If
                Dim e As New ToolEventArgs(tool)
                AddHandler it.MouseEnter, Sub() If EventManager.AllEventsEnabled Then RaiseEvent AfterToolActivate(Me, e)
                AddHandler it.MouseLeave, Sub() If EventManager.AllEventsEnabled Then RaiseEvent AfterToolDeactivate(Me, e)
                If tool.InstanceProps.IsFirstInGroup AndAlso items.Count > 0 Then items.Add(New ToolStripSeparator())
                Dim p = tool.SharedProps
                p.Items.Add(it)
                bound.Add(p)
                p.Apply(it)
                items.Add(it)
            Next
        End Sub

        Private Sub OnClick(tool As ToolBase)
            If TypeOf tool Is StateButtonTool Then tool.SharedProps.Checked = Not tool.SharedProps.Checked
            If EventManager.AllEventsEnabled Then RaiseEvent ToolClick(Me, New ToolClickEventArgs(tool))
        End Sub
    End Class
End Namespace
