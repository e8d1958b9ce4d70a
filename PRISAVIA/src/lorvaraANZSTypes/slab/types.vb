Namespace lorvaraANZSTypes.slab
''' <summary>
''' AS/NZS slab options.
''' </summary>
Partial Public Class types
    Public Enum ANZS_concrete_type
        NWC
    End Enum

    Public Enum en_EC_metal_sheet_stiffening_at_support
        web_without_stiffening
        web_with_stiffening_at_support
    End Enum

    ''' <summary>
    ''' Longitudinal shear design method: m-k (shear bond) or partial interaction.
    ''' </summary>
    Public Enum en_longShearMeth
        mk
        PartialInteraction
    End Enum
End Class
End Namespace
