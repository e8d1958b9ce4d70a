Namespace dorsaRix
''' <summary>
''' Composite member checks of a design code.
''' </summary>
Public Interface IMember
    ''' <summary>
    ''' Implementations can hand back beff1, beff2, beff_full and strix because they are ByRef, so a
    ''' caller must pass variables rather than expressions to keep those values.
    ''' </summary>
    Sub CalcEffectiveWidthOfSlab(ByVal n_th As Integer, ByVal SPAN As Double, ByVal BS1 As Double, ByVal BS2 As Double, ByVal x_coord As Double,
                                 ByRef beff1 As Double, ByRef beff2 As Double, ByRef beff_full As Double, ByRef strix As String)
    ''' <summary>
    ''' Nc1, Nc2, Nc, out_data and strix are ByRef, so an implementation may overwrite them or swap
    ''' out the caller's ArrayList reference altogether.
    ''' </summary>
    Sub CalcPlasticMomentResistOfCompositeASB(depthConcreteSlab As Double, deckDepth As Double, BS1 As Double, BS2 As Double, Load_coord As Double,
                                              bt As Double, tf As Double, d As Double, r As Double, tw As Double, x_coord As Double, fsb As Double, fck As Double,
                                              gamma_c As Double, span As Double,
                                              ByRef Nc1 As Double, ByRef Nc2 As Double, ByRef out_data As ArrayList, ByRef Nc As Double, ByRef strix As String)
    ''' <summary>
    ''' When Ds or Nq is left out, the call passes Double.MaxValue, not zero. Both effective widths,
    ''' UF, reinf_ratio, strix and out_data are ByRef and can be written back.
    ''' </summary>
    Sub CalcTransverseReinforcementRatio(ByVal n_th As Integer, ByVal span As Double, ByVal fck As Double, ByVal fyrk As Double,
                                         ByVal fy As Double, ByVal Asf As Double, ByVal gamma_s As Double, ByVal gamma_c As Double, ByVal hf As Double,
                                         ByVal bs1 As Double, ByVal bs2 As Double, ByVal x_coord As Double,
                                         ByRef beff1 As Double, ByRef beff2 As Double, ByRef UF As Double, ByRef reinf_ratio As Double,
                                         ByRef strix As String, ByRef out_data As ArrayList,
                                         Optional Ds As Double = Double.MaxValue, Optional ByVal Nq As Double = Double.MaxValue)
End Interface

''' <summary>
''' Loading and material options of a design code.
''' </summary>
Public Interface ILoading
End Interface
End Namespace
