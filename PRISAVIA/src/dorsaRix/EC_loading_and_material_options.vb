' Looks up design inputs by category, national annex and concrete grade, returning every result
' through ByRef parameters instead of return values. The load-factor and safety-factor methods
' each set a fixed group of constants per enum case. Both concrete methods work in two stages:
' first they find the cube strength (and, in one, the cylinder strength), then they pick E_cm from
' the cylinder strength and scale it by density for lightweight concrete. The class holds no
' state, so the methods can be called in any order.
Imports PRISAVIA.lorvaraEurocodeTypes

Namespace dorsaRix
Public Class EC_loading_and_material_options
    Implements ILoading

    ''' <summary>
    ''' Sets all three psi values together for each listed category; a category with no Case leaves
    ''' whatever the caller passed in.
    ''' </summary>
    Public Sub getLoadCombinationFactors(BuildingCat As beam.types.en_EC_BuildingCategory, ByRef psi0 As Double, ByRef psi1 As Double, ByRef psi2 As Double)

        Select Case BuildingCat
            ' With all three factors at 1, a load multiplied by any of them stays unscaled.
            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.none
                psi0 = 1
                psi1 = 1
                psi2 = 1

            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.CatA_Residential
                psi0 = 0.7
                psi1 = 0.5
                psi2 = 0.3

            ' Office repeats the residential triple as separate literals, so editing one case does
            ' not change the other; the same holds for congregation and shopping.
            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.CatB_Office
                psi0 = 0.7
                psi1 = 0.5
                psi2 = 0.3

            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.CatC_Congregation
                psi0 = 0.7
                psi1 = 0.7
                psi2 = 0.6

            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.CatD_Shopping
                psi0 = 0.7
                psi1 = 0.7
                psi2 = 0.6

            ' Storage keeps psi0 at 1 and has the highest psi1 and psi2 of the table.
            Case PRISAVIA.lorvaraEurocodeTypes.beam.types.en_EC_BuildingCategory.CatE_Storage
                psi0 = 1
                psi1 = 0.9
                psi2 = 0.8

        End Select
    End Sub

    ''' <summary>
    ''' Assigns all seven factors as one set for NAD_UK; any NAD whose Case assigns nothing returns
    ''' the caller's values untouched.
    ''' </summary>
    Public Sub getPartialSafetyFactors(NAD As PRISAVIA.lorvaraEurocodeTypes.common.types.en_EC_NADs, ByRef gamma_G As Double, ByRef gamma_Q As Double, ByRef gamma_M0 As Double, ByRef gamma_M1 As Double, ByRef gamma_C As Double, ByRef gamma_S As Double, ByRef gamma_VS As Double)

        Select Case NAD

            Case common.types.en_EC_NADs.NAD_UK
                gamma_G = 1.35
                gamma_Q = 1.5
                ' Both steel resistance factors are 1 here, so dividing a resistance by them
                ' leaves it unchanged.
                gamma_M0 = 1
                gamma_M1 = 1
                gamma_C = 1.5
                gamma_S = 1.15
                gamma_VS = 1.25

            Case common.types.en_EC_NADs.NAD_Holland


        End Select

    End Sub

    ''' <summary>
    ''' Only the grade enum that matches concrete_type is read, and the other is ignored. rho
    ''' matters only for LWC. E_cm depends on fck_cyliner, so that value must be set before the E_cm
    ''' lookup.
    ''' </summary>
    Public Sub getConcreteStrength_for_concrete_type(NAD As PRISAVIA.lorvaraEurocodeTypes.common.types.en_EC_NADs, concrete_type As slab.types.en_EC_concrete_type, concrete_grade_LWC As slab.types.en_EC_concrete_grades_LWC, concrete_grade_NWC As slab.types.en_EC_concrete_grades_NWC, rho As Double, ByRef fck_cyliner As Double, ByRef fck_cube As Double, ByRef E_cm As Double)

        Select Case NAD

            Case common.types.en_EC_NADs.NAD_UK
                Select Case concrete_type
                    Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.NWC
                        Select Case concrete_grade_NWC
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C2025
                                fck_cyliner = 20
                                fck_cube = 25
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C2530
                                fck_cyliner = 25
                                fck_cube = 30
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C3037
                                fck_cyliner = 30
                                fck_cube = 37
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C3545
                                fck_cyliner = 35
                                fck_cube = 45
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C4050
                                fck_cyliner = 40
                                fck_cube = 50
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_NWC.C4555
                                fck_cyliner = 45
                                fck_cube = 55
                        End Select
                    Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.LWC
                        Select Case concrete_grade_LWC
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C2528
                                fck_cyliner = 25
                                fck_cube = 28
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C3033
                                fck_cyliner = 30
                                fck_cube = 33
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C3538
                                fck_cyliner = 35
                                fck_cube = 38
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C4044
                                fck_cyliner = 40
                                fck_cube = 44
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C4550
                                fck_cyliner = 45
                                fck_cube = 50
                            Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_grades_LWC.C5055
                                fck_cyliner = 50
                                fck_cube = 55
                        End Select

                End Select

            Case common.types.en_EC_NADs.NAD_Holland

        End Select


        ' Runs for every NAD and keys on fck_cyliner as it stands after the grade lookup,
        ' including a value the caller passed in if no grade matched. The value 50 is reached here
        ' only through LWC C5055.
        Select Case fck_cyliner
            Case 20
                E_cm = 30000
            Case 25
                E_cm = 31000
            Case 30
                E_cm = 33000
            Case 35
                E_cm = 34000
            Case 40
                E_cm = 35000
            Case 45
                E_cm = 36000
            Case 50
                E_cm = 37000
        End Select

        ' Example: LWC C3033 with rho 1800 gives 33000 × (1800/2200)² ≈ 33000 × 0.669 ≈ 22091;
        ' with rho 2200 the factor is 1 and E_cm stays 33000.
        If concrete_type = lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.LWC Then
            E_cm = E_cm * (rho / 2200) ^ (2)
        End If
    End Sub

    ''' <summary>
    ''' Same tables as the grade-based method, but the caller supplies the cylinder strength
    ''' directly. Select Case on a Double matches only exact values, so 32.5 sets neither fck_cube
    ''' nor E_cm.
    ''' </summary>
    Public Sub getConcreteStrength(NAD As common.types.en_EC_NADs, concrete_type As slab.types.en_EC_concrete_type, rho As Double, fck_cylinder As Double, ByRef fck_cube As Double, ByRef E_cm As Double)

        Select Case NAD
            Case common.types.en_EC_NADs.NAD_UK
                Select Case concrete_type
                    Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.NWC
                        Select Case fck_cylinder
                            Case 20
                                fck_cube = 25
                            Case 25
                                fck_cube = 30
                            Case 30
                                fck_cube = 37
                            Case 35
                                fck_cube = 45
                            Case 40
                                fck_cube = 50
                            Case 45
                                fck_cube = 55
                        End Select
                    Case lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.LWC
                        ' The LWC list starts at 25, so LWC with fck_cylinder 20 leaves fck_cube
                        ' unset, yet E_cm still gets 30000 below and is then scaled by density.
                        Select Case fck_cylinder
                            Case 25
                                fck_cube = 28
                            Case 30
                                fck_cube = 33
                            Case 35
                                fck_cube = 38
                            Case 40
                                fck_cube = 44
                            Case 45
                                fck_cube = 50
                            Case 50
                                fck_cube = 55
                        End Select

                End Select
        End Select

        ' This table copies the one in getConcreteStrength_for_concrete_type; keep both in step so
        ' the two methods return the same E_cm for the same strength.
        Select Case fck_cylinder
            Case 20
                E_cm = 30000
            Case 25
                E_cm = 31000
            Case 30
                E_cm = 33000
            Case 35
                E_cm = 34000
            Case 40
                E_cm = 35000
            Case 45
                E_cm = 36000
            Case 50
                E_cm = 37000
        End Select

        ' Scales whatever E_cm holds at this point, so an unmatched strength scales the caller's
        ' incoming value. For example, rho 2000 gives a factor of about 0.826.
        If concrete_type = lorvaraEurocodeTypes.slab.types.en_EC_concrete_type.LWC Then
            E_cm = E_cm * (rho / 2200) ^ (2)
        End If


    End Sub
End Class
End Namespace
