' Analyses a simply supported span of length _L under point forces given at its nodes, adding up
' each force's effect to give shear, moment and deflection at every node, then the smaller of the
' positive and negative shear-diagram areas. Set span, node_coordinates, node_forces, YoungMod and
' Imajor before calling runBeamAnalysis, then read the results_ properties.
Namespace lorvaraANZSSupportCalcs
Public Class lorvara_cls_Beam_Analyse_PL

    Private _L As Double 'span
    Public WriteOnly Property span() As Double
        Set(ByVal value As Double)
            _L = value
        End Set
    End Property


    ''' <summary>
    ''' Node positions measured from the left support; node_forces is read with the same index, so
    ''' both lists must be the same length.
    ''' </summary>
    Private _xcoord As New ArrayList 'node coordinates
    Public WriteOnly Property node_coordinates() As ArrayList
        Set(ByVal value As ArrayList)
            _xcoord = value
        End Set
    End Property

    Private _xForce As New ArrayList 'forces
    Public WriteOnly Property node_forces() As ArrayList
        Set(ByVal value As ArrayList)
            _xForce = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by runBeamAnalysis, which appends without clearing, so repeated calls leave earlier
    ''' results at the front.
    ''' </summary>
    Private _M As New ArrayList
    Private _V As New ArrayList
    Private _defl As New ArrayList

    Private _Av As Double 'area of shear diagram

    Private _E As Double
    Public WriteOnly Property YoungMod() As Double
        Set(ByVal value As Double)
            _E = value
        End Set
    End Property


    Private _Imajor As Double
    Public WriteOnly Property Imajor() As Double
        Set(ByVal value As Double)
            _Imajor = value
        End Set
    End Property


    Public ReadOnly Property results_M() As ArrayList
        Get
            Return _M
        End Get
    End Property

    Public ReadOnly Property results_V() As ArrayList
        Get
            Return _V
        End Get
    End Property

    Public ReadOnly Property results_deflection() As ArrayList
        Get
            Return _defl
        End Get
    End Property

    Public ReadOnly Property results_shear_diagram_area() As Double
        Get
            Return _Av
        End Get
    End Property


    Public Sub runBeamAnalysis()

        Dim v1, v2 As Double

        Dim shear(_xcoord.Count - 1), moment(_xcoord.Count - 1), defl(_xcoord.Count - 1), gradient(_xcoord.Count - 1) As Double

        Dim R1, R2, A1, A2, gmax_pos, gmax_neg As Double

        ' For a force F at xj, v1 = F(L−xj)/L and v2 = F·xj/L are the left and right support
        ' reactions. Example: L = 4, F = 10 at xj = 1, node at 2 gives v1 = 7.5, v2 = 2.5, shear
        ' −2.5 and moment 7.5·2 − 10·1 = 5.
        For i As Integer = 0 To _xcoord.Count - 1

            For j As Integer = 0 To _xcoord.Count - 1

                v1 = CDbl(_xForce(j)) * (_L - CDbl(_xcoord(j))) / _L
                v2 = CDbl(_xForce(j)) * CDbl(_xcoord(j)) / _L




                Dim Vj, a, b, a_j, b2 As Double
                Vj = _xForce(j) 'shear due to force acting at coordinate xj
                a = _xcoord(i)
                b = _L - a
                a_j = _xcoord(j)
                b2 = _L - a_j

                If CDbl(_xcoord(j)) > CDbl(_xcoord(i)) Then
                    shear(i) += v1
                    moment(i) += v1 * CDbl(_xcoord(i))
                    ' The added term is the point-load deflection P·b·x(L²−x²−b²)/(6EIL), so
                    ' gradient holds deflection values.
                    gradient(i) += Vj * b2 * a * (_L ^ 2 - a ^ 2 - b2 ^ 2) / (6 * _E * _Imajor * _L)

                ElseIf CDbl(_xcoord(j)) < CDbl(_xcoord(i)) Then
                    shear(i) += -v2
                    moment(i) += (v1 * CDbl(_xcoord(i)) - CDbl(_xForce(j)) * (CDbl(_xcoord(i)) - CDbl(_xcoord(j))))
                    gradient(i) += Vj * a_j * b * (_L ^ 2 - b ^ 2 - a_j ^ 2) / (6 * _E * _Imajor * _L)

                ElseIf CDbl(_xcoord(j)) = CDbl(_xcoord(i)) Then
                    moment(i) += v1 * CDbl(_xcoord(i))
                    gradient(i) += Vj * b2 * a * (_L ^ 2 - a ^ 2 - b2 ^ 2) / (6 * _E * _Imajor * _L)

                End If
            Next
        Next

        For k As Integer = 0 To _xcoord.Count - 1
            _M.Add(moment(k))
            _V.Add(shear(k))
            _defl.Add(gradient(k))


        Next


        ReDim Preserve shear(_xcoord.Count)
        shear(_xcoord.Count) = A2  'A2


        'Find area of shear diagram
        Dim A_pos, A_neg As Double
        ' Trapezoids of the shear diagram between neighbouring nodes; segments where shear changes
        ' sign count in neither total.
        For i As Integer = 1 To _xcoord.Count - 1
            If shear(i - 1) >= 0 And shear(i) >= 0 Then 'positive area
                A_pos += (CDbl(_xcoord(i)) - CDbl(_xcoord(i - 1))) * ((shear(i) + shear(i - 1)) / 2)

            End If
            If shear(i - 1) <= 0 And shear(i) <= 0 Then
                A_neg += (CDbl(_xcoord(i)) - CDbl(_xcoord(i - 1))) * ((Math.Abs(shear(i)) + Math.Abs(shear(i - 1))) / 2)

            End If
        Next

        _Av = Math.Min(A_pos, A_neg)
    End Sub

End Class
End Namespace
