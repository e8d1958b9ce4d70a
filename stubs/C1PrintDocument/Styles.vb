' Stand-in for the ComponentOne C1PrintDocument library (classic C1.C1PrintDocument API), which can't be had here:
' the style, unit and alignment types the report code (OutputBase and the report generators) sets on blocks,
' tables, rows, columns and cells. Absolute lengths are kept in points (1/72 inch).
Namespace C1.C1PrintDocument

    ' The NZSAS and BS 5950 generators pass bare 0 (left) and 1 (centred).
    Public Enum AlignHorzEnum
        Near = 0
        Left = 0
        Center = 1
        Far = 2
        Right = 2
        Justify = 3
    End Enum

    Public Enum AlignVertEnum
        Near = 0
        Bottom = 2
    End Enum

    Public Enum ImageAlignHorzEnum
        Near
    End Enum

    Public Enum ImageAlignVertEnum
        Center
    End Enum

    ' The BS 5950 fire table passes a bare 3 (inches) for its cell padding.
    Public Enum UnitTypeEnum
        Point = 1
        Percent = 2
        Inch = 3
    End Enum

    Public Class Unit
        Public Property Type As UnitTypeEnum = UnitTypeEnum.Point
        Friend Value As Double, IsSet As Boolean

        ' "5mm", "26pix", "33%", "2cm", "1in", "10pt" (a bare number is points).
        Public WriteOnly Property UnitValue As String
            Set(v As String)
                v = v.Trim().ToLowerInvariant()
                Dim i = 0
                Do While i < v.Length AndAlso "0123456789.-+".Contains(v(i))
                    i += 1
                Loop
                Dim n = Double.Parse(v.Substring(0, i), Globalization.CultureInfo.InvariantCulture)
                Type = UnitTypeEnum.Point
                Select Case v.Substring(i).Trim()
                    Case "%" : Type = UnitTypeEnum.Percent
                    Case "mm" : n *= 72 / 25.4
                    Case "cm" : n *= 72 / 2.54
                    Case "in" : n *= 72
                    Case "pix", "px" : n *= 0.75
                End Select
                Value = n : IsSet = True
            End Set
        End Property

        Friend Function Pt(whole As Single) As Single
            Return CSng(If(Type = UnitTypeEnum.Percent, whole * Value / 100, Value))
        End Function
    End Class

    Public Class UnitRectangle
        Friend L, T, R, B As Single

        Public Sub New(left As Double, top As Double, right As Double, bottom As Double, type As UnitTypeEnum)
            Dim k = If(type = UnitTypeEnum.Inch, 72, 1)
            L = CSng(left * k) : T = CSng(top * k) : R = CSng(right * k) : B = CSng(bottom * k)
        End Sub
    End Class

    Public Class LineDef
        Public Property Empty As Boolean = True
        Public Property WidthPt As Single = 0.5F
    End Class

    Public Class Borders
        Public ReadOnly Property Top As New LineDef
        Public ReadOnly Property Bottom As New LineDef
        Friend ReadOnly Left As New LineDef, Right As New LineDef

        Public WriteOnly Property AllEmpty As Boolean
            Set(v As Boolean)
                For Each l In {Left, Top, Right, Bottom}
                    l.Empty = v
                Next
            End Set
        End Property
    End Class

    Public Class Spacing
        Public ReadOnly Property TopUnit As New Unit
        Public ReadOnly Property BottomUnit As New Unit

        Public Property Top As Single
            Get
                Return TopUnit.Pt(0)
            End Get
            Set(v As Single)
                TopUnit.Value = v : TopUnit.Type = UnitTypeEnum.Point
            End Set
        End Property

        Public Property Bottom As Single
            Get
                Return BottomUnit.Pt(0)
            End Get
            Set(v As Single)
                BottomUnit.Value = v : BottomUnit.Type = UnitTypeEnum.Point
            End Set
        End Property
    End Class

    ' Kept for the callers; no images are placed in the reports.
    Public Class ImageAlign
        Public Property BestFit As Boolean
        Public Property KeepAspectRatio As Boolean
        Public Property AlignHorz As ImageAlignHorzEnum
        Public Property AlignVert As ImageAlignVertEnum
        Public Property StretchHorz As Boolean
        Public Property StretchVert As Boolean
    End Class

    ' Font and TextColor left unset (Nothing / Empty) are taken from the table's cell style, then the document.
    Public Class Style
        Public ReadOnly Property Borders As New Borders
        Public ReadOnly Property Spacing As New Spacing
        Public ReadOnly Property ImageAlign As New ImageAlign
        Public ReadOnly Property BorderTableVert As New LineDef
        Public ReadOnly Property BorderTableHorz As New LineDef
        Public ReadOnly Property ShapeLine As New LineDef
        Public Property Font As Font
        Public Property TextColor As Color
        Public Property BackColor As Color
        Public Property TextAlignHorz As AlignHorzEnum
        Public Property TextAlignVert As AlignVertEnum
        Public Property AlignChildrenVert As AlignVertEnum
        Public Property Padding As UnitRectangle
    End Class

End Namespace
