Namespace lorvaraEurocodeSupportCalcs
Public Class lorvara_cls_SimpleBeamEquations

    ''' <summary>
    ''' Single simply supported span of Deck_Leff. Case 1 puts the Qk1a patch (3 long) at midspan,
    ''' case 2 against a support; Gk1a_sup, Qk1b and Qk1c act over the whole span in both.
    ''' defC is the midspan deflection under the unfactored Gk1a_sup + Qk1c.
    ''' </summary>
    Public Sub calcForces_brimelix_unpropped_simply_supported_span(ByVal Deck_Leff As Double, ByVal nospans As Integer, ByVal Deck_Em As Double, ByVal Deck_Ix As Double, ByVal gamma_G As Double, ByVal gamma_Q As Double, ByVal Gk1a_sup As Double, ByVal Qk1a As Double, ByVal Qk1b As Double, ByVal Qk1c As Double, ByRef Map_case1 As Double, ByRef Map_case2 As Double, ByRef Va_case1 As Double, ByRef Va_case2 As Double, ByRef defC As Double)
        Dim a, b, d As Double
        Dim vq, va, Map, Mq As Double

        a = Deck_Leff
        ' uniform part, common to both cases
        b = gamma_G * Gk1a_sup + gamma_Q * (Qk1b + Qk1c)
        d = b * a
        va = d / 2
        Map = d * a / 8

        ' case 1: patch centred at midspan
        b = gamma_Q * Qk1a
        If a > 3 Then
            d = 3 * b
            vq = d / 2
            Mq = d * (2 * a - 3) / 8
        Else
            d = b * a
            vq = d / 2
            Mq = d * a / 8
        End If
        Va_case1 = va + vq
        Map_case1 = Map + Mq

        ' case 2: patch starting at the support
        If a > 3 Then
            d = 3 * b
            vq = d * (1 - 1.5 / a)
            Mq = 1.5 * d * (1 - 1.5 / a) ^ 2
        End If
        Va_case2 = va + vq
        Map_case2 = Map + Mq

        defC = 5.0# / 384.0# * (Gk1a_sup + Qk1c) * a ^ 4 / (Deck_Em * Deck_Ix)
    End Sub

End Class
End Namespace
