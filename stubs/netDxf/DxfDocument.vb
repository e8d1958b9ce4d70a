' Stand-in for the netDxf library, which can't be had here: reads only the LINE and ARC entities of
' an ASCII DXF stream (group code / value line pairs in the ENTITIES section).
Imports System.Globalization
Imports netDxf.Entities

Namespace netDxf
    Public Structure Vector3
        Public X, Y, Z As Double
    End Structure

    Public Class DxfDocument
        Public ReadOnly Property Lines As New List(Of Line)
        Public ReadOnly Property Arcs As New List(Of Arc)

        Public Shared Function Load(stream As Stream) As DxfDocument
            Dim doc As New DxfDocument()
            Dim r As New StreamReader(stream)
            Dim section As String = "", prev As String = "", cur As Object = Nothing
            Do
                Dim codeLine = r.ReadLine(), value = r.ReadLine()
                If codeLine Is Nothing OrElse value Is Nothing Then Exit Do
                Dim code = Integer.Parse(codeLine.Trim()), v = value.Trim()
                Dim d = If(code >= 10 AndAlso code <= 59, Double.Parse(v, CultureInfo.InvariantCulture), 0)
                If code = 0 Then
                    cur = Nothing
                    If section = "ENTITIES" AndAlso v = "LINE" Then cur = New Line() : doc.Lines.Add(cur)
                    If section = "ENTITIES" AndAlso v = "ARC" Then cur = New Arc() : doc.Arcs.Add(cur)
                    If v = "ENDSEC" Then section = ""
                    prev = v
                ElseIf code = 2 AndAlso prev = "SECTION" Then
                    section = v
                ElseIf TypeOf cur Is Line Then
                    Dim l As Line = cur
                    Select Case code
                        Case 10 : l.StartPoint.X = d
                        Case 20 : l.StartPoint.Y = d
                        Case 30 : l.StartPoint.Z = d
                        Case 11 : l.EndPoint.X = d
                        Case 21 : l.EndPoint.Y = d
                        Case 31 : l.EndPoint.Z = d
                    End Select
                ElseIf TypeOf cur Is Arc Then
                    Dim a As Arc = cur
                    Select Case code
                        Case 10 : a.Center.X = d
                        Case 20 : a.Center.Y = d
                        Case 30 : a.Center.Z = d
                        Case 40 : a.Radius = d
                        Case 50 : a.StartAngle = d
                        Case 51 : a.EndAngle = d
                    End Select
                End If
            Loop
            Return doc
        End Function
    End Class
End Namespace

Namespace netDxf.Entities
    ''' <summary>
    ''' Only the end points are kept here. netDxf's Line also carries layer, colour, line type and
    ''' thickness, and its Arc also carries a normal and thickness; this stub drops all of these.
    ''' </summary>
    Public Class Line
        Public StartPoint, EndPoint As Vector3
    End Class

    Public Class Arc
        Public Center As Vector3
        Public Radius, StartAngle, EndAngle As Double
    End Class
End Namespace
