Imports PRISAVIA.lorvaraANZSTypes

Namespace mibeFen
Public Class ANZS_loading_and_material_options
    Implements dorsaRix.ILoading

    ''' <summary>
    ''' From the characteristic cylinder strength fck (MPa) and density rho (kg/m3): the cube
    ''' strength fcu (taken as 1.25 fck) and the short-term modulus E_cm (MPa) to AS 3600, with the
    ''' mean in-situ strength fcmi = 0.9 (1.2875 - 0.001875 fck) fck. For example, fck 32 and rho
    ''' 2400 give fcmi 35.35 and E_cm = 2400^1.5 x 0.043 x sqrt(35.35) = 30060.
    ''' </summary>
    Public Sub getConcreteStrength(ByVal rho As Double, ByVal fck As Double, ByVal concrete_type As slab.types.ANZS_concrete_type, ByRef fcu As Double, ByRef E_cm As Double)
        Dim fcmi As Double = 0.9 * (1.2875 - 0.001875 * fck) * fck
        fcu = 1.25 * fck
        If fcmi > 40 Then
            E_cm = rho ^ 1.5 * (0.024 * Math.Sqrt(fcmi) + 0.12)
        Else
            E_cm = rho ^ 1.5 * 0.043 * Math.Sqrt(fcmi)
        End If
    End Sub
End Class
End Namespace
