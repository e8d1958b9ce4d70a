' Stand-in for the Infragistics UltraFormattedLinkLabel, which can't be had here. It draws its Value,
' a small HTML-like markup (<b>, <br/>, <font size='n'>, <span style='font-size:..;font-weight:bold'>),
' as word-wrapped text.
Imports System.Text.RegularExpressions

Namespace Infragistics.Win.UltraWinScrollBar
    Public Enum ScrollBarDisplayStyle
        [Default]
        Never
    End Enum
End Namespace

Namespace Infragistics.Win.FormattedLinkLabel
    Public Class UltraFormattedLinkLabel
        Inherits Control
        Private ReadOnly htmlSizes() As Single = {0.65F, 0.85F, 1, 1.15F, 1.5F, 2, 3}
        Private markup As String = "", app As Appearance

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
            app = Attach(Nothing, Nothing, Me)
        End Sub

        ''' <summary>
        ''' ScrollBarDisplayStyle is stored but never read, and text that runs past the bottom is
        ''' cut off with no scrollbar, unlike Infragistics, where the label can scroll content that
        ''' overflows.
        ''' </summary>
        Public Property ScrollBarDisplayStyle As UltraWinScrollBar.ScrollBarDisplayStyle

        Public Property Appearance As Appearance
            Get
                Return app
            End Get
            Set(value As Appearance)
                app = Attach(app, value, Me)
            End Set
        End Property

        Public Property Value As String
            Get
                Return markup
            End Get
            Set(value As String)
                markup = If(value, "")
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim styles As New Stack(Of Font)
            styles.Push(Font)
            Dim x = 2.0F, y = 2.0F, lineH = Font.Height
            Dim fmt As New StringFormat(StringFormat.GenericTypographic)
            fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
            Dim brush As New SolidBrush(ForeColor)
            For Each m As Match In Regex.Matches(markup, "<(/?)(\w+)([^>]*)>|[^<]+")
                Dim f = styles.Peek()
                If Not m.Groups(2).Success Then
                    For Each word In Regex.Split(Net.WebUtility.HtmlDecode(m.Value), "(?<= )")
                        If word = "" Then Continue For
                        Dim w = e.Graphics.MeasureString(word, f, PointF.Empty, fmt).Width
                        If x + w > ClientSize.Width - 2 AndAlso x > 2 Then x = 2 : y += lineH : lineH = f.Height
                        e.Graphics.DrawString(word, f, brush, x, y, fmt)
                        x += w : lineH = Math.Max(lineH, f.Height)
                    Next
                ElseIf m.Groups(2).Value.ToLowerInvariant() = "br" Then
                    x = 2 : y += lineH : lineH = f.Height
                ElseIf m.Groups(1).Value = "/" Then
                    If styles.Count > 1 Then styles.Pop().Dispose()
                Else
                    ' Any other tag, such as <a>, pushes a copy of the current font, so link text
                    ' draws as plain text and can't be clicked, unlike Infragistics.
                    styles.Push(StyledFont(f, m.Groups(2).Value.ToLowerInvariant(), m.Groups(3).Value))
                End If
            Next
            While styles.Count > 1
                styles.Pop().Dispose()
            End While
            fmt.Dispose()
            brush.Dispose()
        End Sub

        ' The font an opening tag gives its text.
        Private Function StyledFont(f As Font, tag As String, attrs As String) As Font
            Dim size = f.SizeInPoints, st = f.Style
            If tag = "b" OrElse tag = "strong" OrElse Regex.IsMatch(attrs, "font-weight\s*:\s*bold", RegexOptions.IgnoreCase) Then st = st Or FontStyle.Bold
            If tag = "i" OrElse tag = "em" Then st = st Or FontStyle.Italic
            Dim m = Regex.Match(attrs, "font-size\s*:\s*([\d.]+)\s*pt", RegexOptions.IgnoreCase)
            If m.Success Then size = CSng(Val(m.Groups(1).Value))
            m = Regex.Match(attrs, "size\s*=\s*['""]?(\d)", RegexOptions.IgnoreCase)
            If tag = "font" AndAlso m.Success Then size = Font.SizeInPoints * htmlSizes(Math.Min(7, Math.Max(1, CInt(m.Groups(1).Value))) - 1)
            Return New Font(f.FontFamily, size, st, GraphicsUnit.Point)
        End Function
    End Class
End Namespace
