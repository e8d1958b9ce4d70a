' Stand-in for the Infragistics UltraWinEditors combo and text editors, which can't be had here. They
' are a ComboBox and a TextBox holding a Value. The combo fills its items from DataSource with
' DisplayMember/ValueMember (or from Items.Add), keeps its Value across rebinding when the new list
' has it, and reports the list item under the mouse through MouseEnterElement.
Imports System.Globalization

Namespace Infragistics.Win.UltraWinEditors
    Public Class ComboItems
        Private ReadOnly box As UltraComboEditor

        Friend Sub New(box As UltraComboEditor)
            Me.box = box
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return box.BaseItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As ValueListItem
            Get
                Return DirectCast(box.BaseItems(index), ValueListItem)
            End Get
        End Property

        ''' <summary>
        ''' Add returns nothing here, whereas Infragistics' Add(dataValue, displayText) returns the
        ''' ValueListItem it creates, so code that uses that result will not build against this
        ''' stub.
        ''' </summary>
        Public Sub Add(dataValue As Object, displayText As String)
            box.BaseItems.Add(New ValueListItem(dataValue, displayText))
        End Sub

        Public Sub Clear()
            box.BaseItems.Clear()
        End Sub
    End Class

    Public Class UltraComboEditor
        Inherits ComboBox
        Implements ISupportInitialize
        Private src As Object, disp, valMember As String, app As Appearance, hover As Integer = -1, binding As Boolean

        Public Sub New()
            Items = New ComboItems(Me)
            DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            app = Attach(Nothing, Nothing, Me)
        End Sub

        Public Shadows ReadOnly Property Items As ComboItems
        ''' <summary>
        ''' ButtonAppearance, ButtonStyle, BorderStyle, DisplayStyle and UseOsThemes are only stored
        ''' in this stub and change nothing that is drawn. In Infragistics, these properties set how
        ''' the editor and its drop-down button look.
        ''' </summary>
        Public Property ButtonAppearance As New Appearance
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property BorderStyle As UIElementBorderStyle
        Public Property DisplayStyle As EmbeddableElementDisplayStyle
        Public Property UseOsThemes As DefaultableBoolean

        Public Event SelectionChanged As EventHandler
        Public Event AfterCloseUp As EventHandler
        Public Event MouseEnterElement(sender As Object, e As UIElementEventArgs)

        Friend ReadOnly Property BaseItems As ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Shadows Property DropDownStyle As DropDownStyle
            Get
                Return If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, Win.DropDownStyle.DropDownList, Win.DropDownStyle.DropDown)
            End Get
            Set(value As DropDownStyle)
                MyBase.DropDownStyle = If(value = Win.DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return src
            End Get
            Set(value As Object)
                src = value : DataBind()
            End Set
        End Property

        Public Shadows Property DisplayMember As String
            Get
                Return disp
            End Get
            Set(value As String)
                disp = value : DataBind()
            End Set
        End Property

        Public Shadows Property ValueMember As String
            Get
                Return valMember
            End Get
            Set(value As String)
                valMember = value : DataBind()
            End Set
        End Property

        Public Shadows ReadOnly Property SelectedItem As ValueListItem
            Get
                Return If(SelectedIndex >= 0, Items(SelectedIndex), Nothing)
            End Get
        End Property

        ' The selected item's data value; with no item selected, the typed text of an editable combo.
        Public Property Value As Object
            Get
                If SelectedIndex >= 0 Then Return Items(SelectedIndex).DataValue
                If MyBase.DropDownStyle = ComboBoxStyle.DropDown AndAlso Text <> "" Then Return Text
                Return Nothing
            End Get
            Set(value As Object)
                Dim i = IndexOfValue(value)
                SelectedIndex = i
                If i < 0 AndAlso MyBase.DropDownStyle = ComboBoxStyle.DropDown Then Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property

        ' Refills the items from DataSource, then selects the previous value again if it is still there.
        ' Rebinding is not a choice of the user's, so it raises no SelectionChanged.
        Public Sub DataBind()
            Dim old = Value
            binding = True
            BeginUpdate()
            MyBase.Items.Clear()
            If src IsNot Nothing Then
                For Each o In DirectCast(ListBindingHelper.GetList(src), IEnumerable)
                    MyBase.Items.Add(New ValueListItem(Member(o, valMember), If(Member(o, disp), "").ToString()))
                Next
            End If
            EndUpdate()
            If old IsNot Nothing Then Value = old
            binding = False
        End Sub

        Private Shared Function Member(o As Object, name As String) As Object
            If o Is Nothing OrElse TypeOf o Is String OrElse o.GetType().IsValueType Then Return o
            ' With no member named, an item shows and holds its first property, as a bound list's first column.
            Dim props = TypeDescriptor.GetProperties(o)
            Dim pd = If(String.IsNullOrEmpty(name), If(props.Count > 0, props(0), Nothing), props.Find(name, True))
            Return If(pd Is Nothing, o, pd.GetValue(o))
        End Function

        Private Function IndexOfValue(v As Object) As Integer
            If v Is Nothing Then Return -1
            For i = 0 To MyBase.Items.Count - 1
                Dim d = Items(i).DataValue
                If Equals(d, v) OrElse (d IsNot Nothing AndAlso (d.ToString() = v.ToString() OrElse
                    (IsNumeric(d) AndAlso IsNumeric(v) AndAlso CDbl(d) = CDbl(v)))) Then Return i
            Next
            Return -1
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If Not binding Then RaiseEvent SelectionChanged(Me, e)
        End Sub

        Protected Overrides Sub OnDropDown(e As EventArgs)
            hover = -1
            MyBase.OnDropDown(e)
        End Sub

        Protected Overrides Sub OnDropDownClosed(e As EventArgs)
            MyBase.OnDropDownClosed(e)
            RaiseEvent AfterCloseUp(Me, e)
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            MyBase.OnMouseEnter(e)
            RaiseEvent MouseEnterElement(Me, New UIElementEventArgs(New UIElement(If(CObj(SelectedItem), Text))))
        End Sub

        ' Items are drawn here so that the one highlighted in the open list can be reported.
        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                TextRenderer.DrawText(e.Graphics, MyBase.Items(e.Index).ToString(), e.Font, e.Bounds, e.ForeColor,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
            If DroppedDown AndAlso e.Index >= 0 AndAlso e.Index <> hover AndAlso (e.State And DrawItemState.Selected) <> 0 AndAlso
                    (e.State And DrawItemState.ComboBoxEdit) = 0 Then
                hover = e.Index
                RaiseEvent MouseEnterElement(Me, New UIElementEventArgs(New UIElement(Items(e.Index))))
            End If
        End Sub
    End Class

    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize
        Private app As Appearance, border As UIElementBorderStyle, seeThrough As Boolean

        Public Sub New()
            app = Attach(Nothing, Nothing, Me)
        End Sub

        ''' <summary>
        ''' DisplayStyle is only stored here and has no effect on drawing, unlike in Infragistics,
        ''' where it changes the editor's look.
        ''' </summary>
        Public Property DisplayStyle As EmbeddableElementDisplayStyle

        Public Event ValueChanged As EventHandler
        Public Event AfterEnterEditMode As EventHandler
        Public Event AfterExitEditMode As EventHandler

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Shadows Property BorderStyle As UIElementBorderStyle
            Get
                Return border
            End Get
            Set(value As UIElementBorderStyle)
                ' Only None is kept distinct here; every other border style becomes a single flat
                ' WinForms border. Infragistics draws each UIElementBorderStyle (for example,
                ' inset, raised or rounded) in its own way.
                border = value
                MyBase.BorderStyle = If(value = UIElementBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        ' A text box can't be see-through, so a transparent colour shows the nearest solid parent colour.
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                seeThrough = value.A < 255
                MyBase.BackColor = If(seeThrough, ParentColor(), value)
            End Set
        End Property

        Private Function ParentColor() As Color
            Dim p = Parent
            While p IsNot Nothing AndAlso p.BackColor.A < 255
                p = p.Parent
            End While
            Return If(p Is Nothing, SystemColors.Control, p.BackColor)
        End Function

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If seeThrough Then MyBase.BackColor = ParentColor()
        End Sub

        Protected Overrides Sub OnParentBackColorChanged(e As EventArgs)
            MyBase.OnParentBackColorChanged(e)
            If seeThrough Then MyBase.BackColor = ParentColor()
        End Sub

        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, "", Convert.ToString(value, CultureInfo.CurrentCulture))
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent ValueChanged(Me, e)
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            RaiseEvent AfterEnterEditMode(Me, e)
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            MyBase.OnLeave(e)
            RaiseEvent AfterExitEditMode(Me, e)
        End Sub
    End Class
End Namespace
