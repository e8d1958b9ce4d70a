' Stand-in for the Infragistics.Win base types the UI uses (appearances, shared enums, UI elements,
' value list items), which can't be had here. Written from the calling code only.
Imports System.Collections.ObjectModel

Namespace Infragistics.Shared
    ' A collection whose items can be found by index or by key (keys ignore case).
    Public Class KeyedList(Of T)
        Inherits Collection(Of T)
        Private ReadOnly keyOf As Func(Of T, String)
        Private ReadOnly changed As Action

        Friend Sub New(keyOf As Func(Of T, String), Optional changed As Action = Nothing)
            Me.keyOf = keyOf
            Me.changed = changed
        End Sub

        Default Public Overloads ReadOnly Property Item(key As String) As T
            Get
                Dim x = Find(key)
                If x Is Nothing Then Throw New KeyNotFoundException("No item has the key '" & key & "'.")
                Return x
            End Get
        End Property

        Friend Function Find(key As String) As T
            For Each x In Me
                If String.Equals(keyOf(x), key, StringComparison.OrdinalIgnoreCase) Then Return x
            Next
            Return Nothing
        End Function

        Public Sub AddRange(items As IEnumerable)
            For Each x In items
                Add(DirectCast(x, T))
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            changed?.Invoke()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            changed?.Invoke()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            changed?.Invoke()
        End Sub
    End Class
End Namespace

Namespace Infragistics.Win
    Public Enum AutoCompleteMode
        [Default]
        None
    End Enum

    Public Enum DefaultableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum DropDownStyle
        [Default]
        DropDown
        DropDownList
    End Enum

    Public Enum EmbeddableElementDisplayStyle
        [Default]
        Office2007
        Office2010
        VisualStudio2005
    End Enum

    Public Enum GradientAlignment
        [Default]
        Element
    End Enum

    Public Enum GradientStyle
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum HeaderStyle
        [Default]
        WindowsXPCommand
    End Enum

    Public Enum TextFlowDirection
        Horizontal
    End Enum

    Public Enum TextTrimming
        [Default]
        None
        EllipsisCharacter
    End Enum

    Public Enum UIElementBorderStyle
        [Default]
        None
        Solid
        Dotted
        Raised
    End Enum

    Public Enum UIElementButtonStyle
        [Default]
        Borderless
    End Enum

    Public Class TextOrientationInfo
        ''' <summary>
        ''' This stub ignores both arguments, unlike Infragistics' TextOrientationInfo, which keeps
        ''' them as its Degrees and FlowDirection.
        ''' </summary>
        Public Sub New(degrees As Integer, flowDirection As TextFlowDirection)
        End Sub
    End Class

    Public Class Margins
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Class

    ' Font settings of an appearance; "True"/"False" strings, anything else leaves the style as is.
    Public Class FontData
        Private ReadOnly owner As Appearance
        Private nm As String, sz As Single, b, i, u, s As String

        Friend Sub New(owner As Appearance)
            Me.owner = owner
        End Sub

        Public Property Name As String
            Get
                Return nm
            End Get
            Set(value As String)
                nm = value : owner.OnChanged()
            End Set
        End Property

        Public Property SizeInPoints As Single
            Get
                Return sz
            End Get
            Set(value As Single)
                sz = value : owner.OnChanged()
            End Set
        End Property

        Public Property BoldAsString As String
            Get
                Return b
            End Get
            Set(value As String)
                b = value : owner.OnChanged()
            End Set
        End Property

        Public Property ItalicAsString As String
            Get
                Return i
            End Get
            Set(value As String)
                i = value : owner.OnChanged()
            End Set
        End Property

        Public Property UnderlineAsString As String
            Get
                Return u
            End Get
            Set(value As String)
                u = value : owner.OnChanged()
            End Set
        End Property

        Public Property StrikeoutAsString As String
            Get
                Return s
            End Get
            Set(value As String)
                s = value : owner.OnChanged()
            End Set
        End Property

        ' The given font changed by these settings, or Nothing when nothing is set.
        Friend Function MakeFont(f As Font) As Font
            If nm = "" AndAlso sz <= 0 AndAlso b & i & u & s = "" Then Return Nothing
            Dim st = f.Style
            st = Pick(st, FontStyle.Bold, b) : st = Pick(st, FontStyle.Italic, i)
            st = Pick(st, FontStyle.Underline, u) : st = Pick(st, FontStyle.Strikeout, s)
            Return New Font(If(nm = "", f.FontFamily.Name, nm), If(sz > 0, sz, f.SizeInPoints), st, GraphicsUnit.Point)
        End Function

        Private Shared Function Pick(st As FontStyle, flag As FontStyle, v As String) As FontStyle
            If String.Equals(v, "True", StringComparison.OrdinalIgnoreCase) Then Return st Or flag
            If String.Equals(v, "False", StringComparison.OrdinalIgnoreCase) Then Return st And Not flag
            Return st
        End Function
    End Class

    ' Colours, image, font and text alignment. Controls that use an appearance get its colours, font
    ' (and a label its alignment) applied whenever it changes; hand-drawn parts read it when painting.
    Public Class Appearance
        Private bc, fc As Color, ha, va As String
        Friend ReadOnly Owners As New List(Of Control)
        Friend Event Changed As EventHandler

        Public Sub New()
            FontData = New FontData(Me)
        End Sub

        Public ReadOnly Property FontData As FontData
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property BackGradientStyle As GradientStyle
        Public Property BackGradientAlignment As GradientAlignment
        Public Property TextTrimming As TextTrimming
        Public Property Image As Object

        Public Property BackColor As Color
            Get
                Return bc
            End Get
            Set(value As Color)
                bc = value : OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return fc
            End Get
            Set(value As Color)
                fc = value : OnChanged()
            End Set
        End Property

        Public Property TextHAlignAsString As String
            Get
                Return ha
            End Get
            Set(value As String)
                ha = value : OnChanged()
            End Set
        End Property

        Public Property TextVAlignAsString As String
            Get
                Return va
            End Get
            Set(value As String)
                va = value : OnChanged()
            End Set
        End Property

        Friend Sub OnChanged()
            For Each c In Owners
                ApplyTo(c)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Friend Sub ApplyTo(c As Control)
            If Not bc.IsEmpty Then
                Try
                    c.BackColor = bc
                Catch ex As ArgumentException ' the control can't show a transparent colour
                End Try
            End If
            If Not fc.IsEmpty Then c.ForeColor = fc
            Dim f = FontData.MakeFont(c.Font)
            If f IsNot Nothing Then c.Font = f
            If TypeOf c Is Label AndAlso ha & va <> "" Then
                Dim col = Array.IndexOf({"left", "center", "right"}, If(ha, "left").ToLowerInvariant())
                Dim row = Array.IndexOf({"top", "middle", "bottom"}, If(va, "top").ToLowerInvariant())
                DirectCast(c, Label).TextAlign = CType(1 << (Math.Max(col, 0) + 4 * Math.Max(row, 0)), ContentAlignment)
            End If
        End Sub

        Friend Function FontFor(f As Font) As Font
            Return If(FontData.MakeFont(f), f)
        End Function
    End Class

    Friend Module AppearanceBinding
        ' Moves a control from its old appearance to a new one (a fresh one for Nothing) and applies it.
        Friend Function Attach(old As Appearance, value As Appearance, c As Control) As Appearance
            If old IsNot Nothing Then old.Owners.Remove(c)
            If value Is Nothing Then value = New Appearance
            value.Owners.Add(c)
            value.ApplyTo(c)
            Return value
        End Function
    End Module

    Public Class ValueListItem
        Public Sub New(dataValue As Object, displayText As String)
            Me.DataValue = dataValue
            Me.DisplayText = displayText
        End Sub

        Public Property DataValue As Object
        Public Property DisplayText As String

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    ' The part of a control under the mouse; its context objects are what it shows (cell, header, item).
    Public Class UIElement
        Private ReadOnly contexts() As Object

        Friend Sub New(ParamArray contexts() As Object)
            Me.contexts = contexts
        End Sub

        Public Function GetContext(Optional type As Type = Nothing) As Object
            For Each o In contexts
                If o IsNot Nothing AndAlso (type Is Nothing OrElse type.IsInstanceOfType(o)) Then Return o
            Next
            Return Nothing
        End Function
    End Class

    Public Class UIElementEventArgs
        Inherits EventArgs

        Friend Sub New(element As UIElement)
            Me.Element = element
        End Sub

        Public ReadOnly Property Element As UIElement
    End Class
End Namespace
