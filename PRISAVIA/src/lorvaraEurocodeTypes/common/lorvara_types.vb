Namespace lorvaraEurocodeTypes.common
    ''' <summary>
    ''' Eurocode options shared by beams and slabs.
    ''' </summary>
    Partial Public Class types
        Public Enum en_EC_NADs
            NAD_UK
            NAD_Ireland
            NAD_Holland
        End Enum
    End Class
End Namespace

Namespace lorvaraEurocodeTypes.beam
    Partial Public Class types
        Public Enum en_EC_SectionShape
            IorH
            RHS
            SHS
            SFB
        End Enum

        ''' <summary>
        ''' Loading pattern, which sets the C1 moment coefficient for Mcr.
        ''' </summary>
        Public Enum en_EC_LoadType
            UDL_only
            PointLoadAtMidSpan
            TwoSymmetricalPointLoads
            OnePointLoadSomewhere
            UDL_plus_PL
        End Enum

        Public Enum en_EC_Mcr_section_type
            open_section
            closed_section
        End Enum

        ''' <summary>
        ''' Values are set explicitly, so converting a member to Integer gives the class number
        ''' (CLASS3 gives 3), and comparisons follow class order.
        ''' </summary>
        Public Enum en_EC_SectClassification_Class
            CLASS1 = 1
            CLASS2 = 2
            CLASS3 = 3
            CLASS4 = 4
        End Enum

        ''' <summary>
        ''' none is the first member, with value 0, so an unset field of this type reads as none
        ''' rather than as a real curve.
        ''' </summary>
        Public Enum en_EC_BucklingCurve
            none
            Curve_A
            Curve_B
            Curve_C
        End Enum

        ''' <summary>
        ''' Imposed load categories of EN 1991-1-1, which set the psi factors.
        ''' </summary>
        Public Enum en_EC_BuildingCategory
            ''' <summary>
            ''' As with the buckling curves, none has value 0, so an uninitialised category reads as
            ''' none.
            ''' </summary>
            none
            CatA_Residential
            CatB_Office
            CatC_Congregation
            CatD_Shopping
            CatE_Storage
        End Enum
    End Class
End Namespace

Namespace lorvaraEurocodeTypes.slab
    Partial Public Class types
        ''' <summary>
        ''' Decides which of the two grade enumerations below applies to a slab.
        ''' </summary>
        Public Enum en_EC_concrete_type
            NWC
            LWC
        End Enum

        ''' <summary>
        ''' Each name joins the two strength figures, so C3037 stands for C30/37. The underlying
        ''' values are just 0 to 5 and carry no strength.
        ''' </summary>
        Public Enum en_EC_concrete_grades_NWC
            C2025
            C2530
            C3037
            C3545
            C4050
            C4555
        End Enum

        Public Enum en_EC_concrete_grades_LWC
            C2528
            C3033
            C3538
            C4044
            C4550
            C5055
        End Enum

        Public Enum en_EC_metal_sheet_stiffening_at_support
            web_without_stiffening
            web_with_stiffening_at_support
        End Enum

        ''' <summary>
        ''' Longitudinal shear design method: m-k (shear bond) or partial interaction.
        ''' </summary>
        Public Enum en_longShearMeth
            ''' <summary>
            ''' mk has value 0, so an unset field of this type holds mk.
            ''' </summary>
            mk
            PartialInteraction
        End Enum
    End Class
End Namespace
