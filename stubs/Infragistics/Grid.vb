' Stand-in for the Infragistics UltraWinGrid, which can't be had here. The grid shows its bound list
' in a DataGridView: the first band's columns (laid out by the designer or taken from the list's
' properties) match the item properties by key, other columns hold their own values. Edits are
' written back to the list items; CellChange, AfterCellUpdate, AfterCellActivate and
' MouseEnterElement are raised as the user types, commits, moves and points.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports Infragistics.Shared

Namespace Infragistics.Win.UltraWinGrid
    Public Enum Activation
        AllowEdit
        NoEdit
    End Enum

    Public Enum AllowColMoving
        [Default]
        NotAllowed
    End Enum

    Public Enum AutoFitStyle
        None
        ResizeAllColumns
    End Enum

    Public Enum CardStyle
        [Default]
        Compressed
    End Enum

    Public Enum CellClickAction
        [Default]
        EditAndSelectText
        RowSelect
    End Enum

    Public Enum ColumnStyle
        [Default]
        WrapText
    End Enum

    Public Enum HeaderClickAction
        [Default]
        SortMulti
        SortSingle
    End Enum

    Public Enum LabelPosition
        [Default]
        None
    End Enum

    Public Enum RowLayoutSizing
        [Default]
        Both
    End Enum

    Public Enum RowLayoutStyle
        None
        ColumnLayout
    End Enum

    Public Enum RowSizing
        [Default]
        AutoFree
    End Enum

    Public Enum ScrollBounds
        ScrollToLastItem
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default]
        Immediate
    End Enum

    Public Enum SortIndicator
        [Default]
        Disabled
    End Enum

    Public Enum ViewStyle
        [Default]
        SingleBand
    End Enum

    Public Enum ViewStyleBand
        [Default]
        OutlookGroupBy
    End Enum

    Public Class CellEventArgs
        Inherits EventArgs

        Friend Sub New(cell As UltraGridCell)
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Cell As UltraGridCell
    End Class

    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class UltraGridOverride
        ''' <summary>
        ''' Of the Override settings, ApplyLayout reads only RowSelectors, RowSizing and
        ''' WrapHeaderText. The appearances here are never applied, so colors set in them don't
        ''' show, unlike Infragistics.
        ''' </summary>
        Public Property ActiveCellAppearance As New Appearance
        Public Property ActiveRowAppearance As New Appearance
        Public Property CardAreaAppearance As New Appearance
        Public Property CellAppearance As New Appearance
        Public Property GroupByRowAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property RowAppearance As New Appearance
        Public Property SelectedRowAppearance As New Appearance
        Public Property TemplateAddRowAppearance As New Appearance
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleHeader As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        ''' <summary>
        ''' Neither this nor the column's CellClickAction is read. The DataGridView enters edit mode
        ''' on every cell it moves to, so RowSelect does not select whole rows as it does in
        ''' Infragistics.
        ''' </summary>
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        ''' <summary>
        ''' Columns are always created NotSortable, so a header click never sorts, whatever
        ''' HeaderClickAction says. In Infragistics, SortSingle and SortMulti sort on click.
        ''' </summary>
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowSelectors As DefaultableBoolean
        Public Property RowSizing As RowSizing
        Public Property WrapHeaderText As DefaultableBoolean
        Public Property AllowColMoving As AllowColMoving
        Public Property ColumnHeaderTextOrientation As TextOrientationInfo
        Public Property AllowRowLayoutLabelSizing As RowLayoutSizing
    End Class

    Public Class GroupByBox
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property PromptAppearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property Hidden As Boolean
    End Class

    Public Class EmptyRowSettings
        Public Property ShowEmptyRows As Boolean
    End Class

    Public Class CardSettings
        Public Property Style As CardStyle
    End Class

    Public Class BandHeader
        Public Property Appearance As New Appearance
    End Class

    Public Class RowLayoutColumnInfo
        Public Property MinimumLabelSize As Size
        Public Property PreferredLabelSize As Size
        Public Property ActualLabelSize As Size
    End Class

    Public Class ColumnHeader
        Friend Sub New(column As UltraGridColumn)
            Me.Column = column
        End Sub

        Public ReadOnly Property Column As UltraGridColumn
        Public Property Appearance As New Appearance
        Public Property Caption As String
        Public Property VisiblePosition As Integer
    End Class

    Public Class UltraGridLayout
        Public Sub New()
            Bands = New KeyedList(Of UltraGridBand)(Function(b) b.Key)
        End Sub

        Public ReadOnly Property Bands As KeyedList(Of UltraGridBand)
        Public ReadOnly Property Override As New UltraGridOverride
        ''' <summary>
        ''' ViewStyle, ViewStyleBand, ScrollBounds, ScrollStyle and the GroupByBox settings are
        ''' stored but never read. The group-by box never shows, even with ViewStyleBand set to
        ''' OutlookGroupBy, unlike Infragistics.
        ''' </summary>
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public ReadOnly Property EmptyRowSettings As New EmptyRowSettings
        Public Property Appearance As New Appearance
        Public Property AutoFitStyle As AutoFitStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyle As ViewStyle
        Public Property ViewStyleBand As ViewStyleBand

        Public ReadOnly Property BandsSerializer As KeyedList(Of UltraGridBand)
            Get
                Return Bands
            End Get
        End Property
    End Class

    Public Class UltraGridBand
        ''' <summary>
        ''' parentIndex is ignored, and DataBind shows only the first band. Child bands and
        ''' hierarchical data therefore never appear, unlike Infragistics, where bands form a
        ''' parent-child tree.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
            Me.Key = key
            Columns = New KeyedList(Of UltraGridColumn)(Function(c) c.Key)
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Columns As KeyedList(Of UltraGridColumn)
        Public ReadOnly Property CardSettings As New CardSettings
        Public ReadOnly Property Header As New BandHeader
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property ColHeaderLines As Integer
        Public Property Indentation As Integer
        Public Property IndentationGroupByRow As Integer
        Public Property RowLayoutLabelPosition As LabelPosition
        Public Property RowLayoutStyle As RowLayoutStyle
    End Class

    Public Class UltraGridColumn
        Friend Prop As PropertyDescriptor, View As DataGridViewColumn, Fill As Boolean
        Private act As Activation, hid As Boolean, w As Integer, st As ColumnStyle

        Public Sub New(key As String)
            Me.Key = key
            Header = New ColumnHeader(Me)
        End Sub

        Public Sub New(key As String, index As Integer)
            Me.New(key)
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As ColumnHeader
        Public ReadOnly Property RowLayoutColumnInfo As New RowLayoutColumnInfo
        Public Property AutoCompleteMode As AutoCompleteMode
        Public Property CellClickAction As CellClickAction
        Public Property CellMultiLine As DefaultableBoolean
        ''' <summary>
        ''' Sync reads MaxWidth only to turn off auto-sizing when it equals MinWidth. Otherwise a
        ''' column can grow past it, unlike Infragistics, where MaxWidth caps the width.
        ''' </summary>
        Public Property MaxWidth As Integer
        Public Property MinWidth As Integer
        Public Property SortIndicator As SortIndicator
        Public Property VertScrollBar As Boolean

        Public Property CellActivation As Activation
            Get
                Return act
            End Get
            Set(value As Activation)
                act = value : Sync()
            End Set
        End Property

        Public Property Hidden As Boolean
            Get
                Return hid
            End Get
            Set(value As Boolean)
                hid = value : Sync()
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return w
            End Get
            Set(value As Integer)
                w = value : Sync()
            End Set
        End Property

        Public Property Style As ColumnStyle
            Get
                Return st
            End Get
            Set(value As ColumnStyle)
                st = value : Sync()
            End Set
        End Property

        ' Shows these settings on the DataGridView column, once bound.
        Friend Sub Sync()
            If View Is Nothing Then Return
            View.HeaderText = If(Header.Caption, If(Prop?.DisplayName, Key))
            View.ReadOnly = act = Activation.NoEdit OrElse (Prop IsNot Nothing AndAlso Prop.IsReadOnly)
            View.Visible = Not hid
            If MinWidth > 2 Then View.MinimumWidth = MinWidth
            If MaxWidth > 0 AndAlso MaxWidth = MinWidth Then View.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            If w > 0 Then
                If Fill AndAlso View.AutoSizeMode <> DataGridViewAutoSizeColumnMode.None Then View.FillWeight = w Else View.Width = w
            End If
            Dim wrap = st = ColumnStyle.WrapText OrElse CellMultiLine = DefaultableBoolean.True
            View.DefaultCellStyle.WrapMode = If(wrap, DataGridViewTriState.True, DataGridViewTriState.NotSet)
        End Sub
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Grid As UltraGrid
        Friend View As DataGridViewRow
        Private app As Appearance, hid As Boolean

        Friend Sub New(grid As UltraGrid, item As Object)
            Me.Grid = grid
            ListObject = item
            Cells = New KeyedList(Of UltraGridCell)(Function(c) c.Column.Key)
        End Sub

        Public ReadOnly Property ListObject As Object
        Public ReadOnly Property Cells As KeyedList(Of UltraGridCell)

        Public ReadOnly Property Appearance As Appearance
            Get
                If app Is Nothing Then
                    app = New Appearance
                    AddHandler app.Changed, Sub()
                                                If Not app.ForeColor.IsEmpty Then View.DefaultCellStyle.ForeColor = app.ForeColor
                                                If Not app.BackColor.IsEmpty Then View.DefaultCellStyle.BackColor = app.BackColor
                                            End Sub
                End If
                Return app
            End Get
        End Property

        Public Property Hidden As Boolean
            Get
                Return hid
            End Get
            Set(value As Boolean)
                hid = value
                If value AndAlso Grid.View.CurrentCell IsNot Nothing AndAlso Grid.View.CurrentCell.RowIndex = View.Index Then Grid.View.CurrentCell = Nothing
                View.Visible = Not value
            End Set
        End Property
    End Class

    Public Class UltraGridCell
        Private own As Object, app As Appearance

        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn

        Friend ReadOnly Property View As DataGridViewCell
            Get
                Return Row.View.Cells(Column.View.Index)
            End Get
        End Property

        ' A bound cell reads and writes the list item's property (converting to its type).
        Public Property Value As Object
            Get
                Return If(Column.Prop Is Nothing, own, Column.Prop.GetValue(Row.ListObject))
            End Get
            Set(v As Object)
                If Column.Prop Is Nothing Then
                    own = v
                Else
                    Column.Prop.SetValue(Row.ListObject, ConvertTo(v, Column.Prop.PropertyType))
                End If
                Row.Grid.ShowCell(Me)
            End Set
        End Property

        ' The text shown, or being typed while the cell is in edit mode.
        Public ReadOnly Property Text As String
            Get
                Dim g = Row.Grid.View
                If g.IsCurrentCellInEditMode AndAlso g.CurrentCell Is View Then Return g.EditingControl.Text
                Return Format(Value)
            End Get
        End Property

        Public ReadOnly Property Appearance As Appearance
            Get
                If app Is Nothing Then
                    app = New Appearance
                    AddHandler app.Changed, Sub()
                                                If Not app.ForeColor.IsEmpty Then View.Style.ForeColor = app.ForeColor
                                                If Not app.BackColor.IsEmpty Then View.Style.BackColor = app.BackColor
                                            End Sub
                End If
                Return app
            End Get
        End Property

        Friend Shared Function Format(v As Object) As String
            Return If(v Is Nothing OrElse TypeOf v Is DBNull, "", Convert.ToString(v, CultureInfo.CurrentCulture))
        End Function

        Private Shared Function ConvertTo(v As Object, t As Type) As Object
            Dim nt = If(Nullable.GetUnderlyingType(t), t)
            If v Is Nothing OrElse nt.IsInstanceOfType(v) Then Return v
            If TypeOf v Is String Then
                If v = "" AndAlso nt IsNot GetType(String) Then Return If(nt Is t AndAlso nt.IsValueType, Activator.CreateInstance(nt), Nothing)
                Return TypeDescriptor.GetConverter(nt).ConvertFromString(Nothing, CultureInfo.CurrentCulture, CStr(v))
            End If
            If nt.IsEnum Then Return [Enum].ToObject(nt, v)
            Return Convert.ChangeType(v, nt, CultureInfo.CurrentCulture)
        End Function
    End Class

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize
        Friend ReadOnly View As New DataGridView()
        Private src As Object, binding, syncing, editing As Boolean

        Public Sub New()
            View.Dock = DockStyle.Fill
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            View.AllowUserToResizeRows = False
            View.EditMode = DataGridViewEditMode.EditOnEnter
            View.BackgroundColor = SystemColors.Window
            Controls.Add(View)
            AddHandler View.CurrentCellChanged, AddressOf ViewCurrentCellChanged
            AddHandler View.CellValueChanged, AddressOf ViewCellValueChanged
            AddHandler View.EditingControlShowing, AddressOf ViewEditingControlShowing
            AddHandler View.CellEndEdit, Sub() editing = False
            AddHandler View.CellMouseEnter, AddressOf ViewCellMouseEnter
            AddHandler View.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler View.MouseHover, Sub(s, e) OnMouseHover(e)
        End Sub

        Public ReadOnly Property DisplayLayout As New UltraGridLayout
        Public ReadOnly Property Rows As New Collection(Of UltraGridRow)
        Public Property UseOsThemes As DefaultableBoolean

        Public Event CellChange(sender As Object, e As CellEventArgs)
        Public Event AfterCellUpdate(sender As Object, e As CellEventArgs)
        Public Event AfterCellActivate As EventHandler
        Public Event MouseEnterElement(sender As Object, e As UIElementEventArgs)

        Public Property DataSource As Object
            Get
                Return src
            End Get
            Set(value As Object)
                src = value : DataBind()
            End Set
        End Property

        Public ReadOnly Property ActiveCell As UltraGridCell
            Get
                Dim c = View.CurrentCell
                If c Is Nothing OrElse c.RowIndex < 0 OrElse c.RowIndex >= Rows.Count Then Return Nothing
                Return Rows(c.RowIndex).Cells(View.Columns(c.ColumnIndex).Name)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyLayout()
        End Sub

        ' Rebuilds columns and rows from the data source and the first band's layout.
        Public Sub DataBind()
            View.EndEdit()
            binding = True
            Try
                View.CurrentCell = Nothing
                Dim bands = DisplayLayout.Bands
                If bands.Count = 0 Then bands.Add(New UltraGridBand("Band 0", -1))
                Dim band = bands(0)
                For Each c In band.Columns
                    c.Prop = Nothing
                    c.View = Nothing
                Next
                If src IsNot Nothing Then
                    For Each p As PropertyDescriptor In ListBindingHelper.GetListItemProperties(src)
                        Dim c = band.Columns.Find(p.Name)
                        If c Is Nothing Then
                            c = New UltraGridColumn(p.Name)
                            c.Header.VisiblePosition = band.Columns.Count
                            band.Columns.Add(c)
                        End If
                        c.Prop = p
                    Next
                End If
                Rows.Clear()
                View.Rows.Clear()
                View.Columns.Clear()
                Dim fill = DisplayLayout.AutoFitStyle = AutoFitStyle.ResizeAllColumns
                For Each c In band.Columns.OrderBy(Function(x) x.Header.VisiblePosition)
                    ' Every column is a text box column that holds formatted strings. Boolean
                    ' properties show as text rather than the check boxes Infragistics gives them,
                    ' and typed text is converted back by UltraGridCell.Value.
                    c.View = New DataGridViewTextBoxColumn() With {.Name = c.Key, .SortMode = DataGridViewColumnSortMode.NotSortable, .ValueType = GetType(String)}
                    c.Fill = fill
                    View.Columns.Add(c.View)
                    c.Sync()
                Next
                If src IsNot Nothing Then
                    ' Rows are built only here. Items added to or removed from the list later, or
                    ' changed outside the grid, show only after DataBind runs again or DataSource
                    ' is set, unlike Infragistics, which follows the list's change notifications.
                    For Each item In DirectCast(ListBindingHelper.GetList(src), IEnumerable)
                        Dim r As New UltraGridRow(Me, item)
                        r.View = View.Rows(View.Rows.Add())
                        For Each c In band.Columns
                            r.Cells.Add(New UltraGridCell(r, c))
                        Next
                        Rows.Add(r)
                        For Each cell In r.Cells
                            ShowCell(cell)
                        Next
                    Next
                End If
                ApplyLayout()
                View.CurrentCell = Nothing
            Finally
                binding = False
            End Try
        End Sub

        Private Sub ApplyLayout()
            Dim lay = DisplayLayout, band = lay.Bands.FirstOrDefault()
            If Not lay.Appearance.BackColor.IsEmpty AndAlso lay.Appearance.BackColor.A = 255 Then View.BackgroundColor = lay.Appearance.BackColor
            View.RowHeadersVisible = lay.Override.RowSelectors = DefaultableBoolean.True
            View.AutoSizeColumnsMode = If(lay.AutoFitStyle = AutoFitStyle.ResizeAllColumns, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            View.AutoSizeRowsMode = If(lay.Override.RowSizing = RowSizing.AutoFree, DataGridViewAutoSizeRowsMode.AllCells, DataGridViewAutoSizeRowsMode.None)
            If lay.Override.WrapHeaderText = DefaultableBoolean.True OrElse (band IsNot Nothing AndAlso band.ColHeaderLines > 1) Then
                View.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                View.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
            End If
        End Sub

        ' Puts a cell's value on screen (into the editor too when the cell is being edited).
        Friend Sub ShowCell(cell As UltraGridCell)
            If syncing OrElse cell.Column.View Is Nothing Then Return
            syncing = True
            Try
                Dim text = UltraGridCell.Format(cell.Value)
                If View.IsCurrentCellInEditMode AndAlso View.CurrentCell Is cell.View AndAlso View.EditingControl.Text <> text Then View.EditingControl.Text = text
                If Not text.Equals(cell.View.Value) Then cell.View.Value = text
            Finally
                syncing = False
            End Try
        End Sub

        Private Function CellAt(rowIndex As Integer, columnIndex As Integer) As UltraGridCell
            If rowIndex < 0 OrElse rowIndex >= Rows.Count OrElse columnIndex < 0 Then Return Nothing
            Return Rows(rowIndex).Cells(View.Columns(columnIndex).Name)
        End Function

        Private Sub ViewCurrentCellChanged(sender As Object, e As EventArgs)
            If Not binding AndAlso ActiveCell IsNot Nothing Then RaiseEvent AfterCellActivate(Me, EventArgs.Empty)
        End Sub

        ' A committed edit is written to the item; text that doesn't convert puts the old value back.
        Private Sub ViewCellValueChanged(sender As Object, e As DataGridViewCellEventArgs)
            If binding OrElse syncing Then Return
            Dim cell = CellAt(e.RowIndex, e.ColumnIndex)
            If cell Is Nothing Then Return
            Try
                cell.Value = View.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            Catch ex As Exception
                ShowCell(cell)
                Return
            End Try
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(cell))
        End Sub

        Private Sub ViewEditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
            RemoveHandler e.Control.TextChanged, AddressOf EditorTextChanged
            RemoveHandler e.Control.KeyPress, AddressOf EditorKeyPress
            AddHandler e.Control.TextChanged, AddressOf EditorTextChanged
            AddHandler e.Control.KeyPress, AddressOf EditorKeyPress
            editing = True
        End Sub

        Private Sub EditorTextChanged(sender As Object, e As EventArgs)
            If editing AndAlso Not syncing AndAlso ActiveCell IsNot Nothing Then RaiseEvent CellChange(Me, New CellEventArgs(ActiveCell))
        End Sub

        Private Sub EditorKeyPress(sender As Object, e As KeyPressEventArgs)
            If editing Then OnKeyPress(e)
        End Sub

        Private Sub ViewCellMouseEnter(sender As Object, e As DataGridViewCellEventArgs)
            If e.ColumnIndex < 0 Then Return
            Dim col = DisplayLayout.Bands(0).Columns(View.Columns(e.ColumnIndex).Name)
            Dim el = If(e.RowIndex < 0, New UIElement(col.Header, col), New UIElement(CellAt(e.RowIndex, e.ColumnIndex), col))
            RaiseEvent MouseEnterElement(Me, New UIElementEventArgs(el))
        End Sub
    End Class
End Namespace
