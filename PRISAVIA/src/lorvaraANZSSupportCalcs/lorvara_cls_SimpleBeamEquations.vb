Namespace lorvaraANZSSupportCalcs
Public Class lorvara_cls_SimpleBeamEquations


    ''' <summary>
    ''' Only Deck_Leff is used as the span. Each case treats a single simply supported span of that
    ''' length.
    ''' </summary>
    Public Sub calcForces_brimelix_unpropped_simply_supported_span(ByVal Deck_Leff As Double, ByVal nospans As Integer, ByVal Deck_Em As Double, ByVal Deck_Ix As Double, ByVal gamma_G As Double, ByVal gamma_Q As Double, ByVal Gk1a_sup As Double, ByVal Qk1a As Double, ByVal Qk1b As Double, ByVal Qk1c As Double, ByVal Qk1d As Double, ByRef Map_case1 As Double, ByRef Map_case2 As Double, ByRef Map_case3 As Double, ByRef Va_case1 As Double, ByRef Va_case2 As Double, ByRef Va_case3 As Double, ByRef defC As Double)

        ' case 1
        ' apply q1a to left span.
        ' apply q1b to centre span
        ' apply q1c to middle of right span
        ' maximum moment at support 1
        ' maximum shear at support 2
        ' maximum deflection at q1c on right span
        ' case 2
        ' apply q1a to right span.
        ' apply q1b to centre span
        ' apply q1c to middle of left span
        ' maximum moment at support 2
        ' maximum shear at support 2
        ' maximum deflection at q1c on left span
        ' case 3
        ' apply q1d
        ' maximum moment at centre of span q1d
        ' maximum shear at support q1d

        Dim a, b, c, d As Double
        Dim vq, va, Map, Mq As Double

        a = Deck_Leff

        ' case 1
        ' apply q1a to left span
        b = gamma_Q * Qk1a
        ' Qk1a acts over a patch 3 long, in Deck_Leff's length unit, centred at midspan when the
        ' span exceeds 3; otherwise it covers the whole span. For example, a=4 and b=2 give load
        ' 6, shear 3 and moment 6*(8-3)/8 = 3.75.
        If a > 3 Then
            d = 3 * b
            vq = b * 3 / 2
            Mq = d * (2 * a - 3) / 8
        Else
            d = b * a
            vq = d / 2
            Mq = d * a / 8
        End If
        ' apply loads to middle two spans - assume spans equal so will be uniformly loaded
        b = gamma_G * Gk1a_sup + gamma_Q * (Qk1c + Qk1b)
        d = b * a
        va = d / 2
        Map = d * a / 8

        Va_case1 = va + vq
        Map_case1 = Map + Mq

        ' case 2
        ' apply q1a to right span
        b = gamma_Q * Qk1a
        If a > 3 Then
            d = 3 * b
            ' Here the 3-long patch starts at the support. The near reaction is W(1-1.5/a), and
            ' the peak moment 1.5W(1-1.5/a)^2 occurs where the shear is zero. For example, a=4 and
            ' W=6 give 3.75 and about 3.52.
            vq = d * (1 - 1.5 / a)
            Mq = 1.5 * d * (1 - 1.5 / a) ^ 2
        Else
            d = b * a
            vq = d / 2
            Mq = d * a / 8
        End If

        b = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
        d = b * a
        va = d / 2
        Map = d * a / 8
        Map_case2 = Map + Mq
        Va_case2 = va + vq
        ' The deflection uses the unfactored Gk1a_sup and Qk1c, not the gamma-factored loads.
        ' Units of load, span, Deck_Em and Deck_Ix must agree.
        defC = 5.0# / 384.0# * (Gk1a_sup + Qk1c)
        defC = defC * a ^ 4 / (Deck_Em * Deck_Ix)

        ' case 3
        ' sum moments about one end to get left and right hand reaction
        c = gamma_Q * Qk1d
        b = gamma_G * Gk1a_sup
        d = (b + c) * a
        va = d / 2
        Map = d * a / 8
        Map_case3 = Map
        Va_case3 = va

    End Sub

End Class
End Namespace
