''' <summary>
''' Names for the values of the engine's inputs, as the reports compare them.
''' </summary>
Public NotInheritable Class PRISAVIA_Constants
    ' slab_continuity
    Public Enum beam_end_condition
        BEC_SS = en_SlabContinuity.scSingle
        BEC_End = en_SlabContinuity.scEnd
        BEC_int = en_SlabContinuity.scInternal
    End Enum
    ' typeofdeck: the deep deck, spanning from support to support on its own.
    Public Enum TYPEOFDECKS
        SINGLESPANDECK = typeofdeck_index.Deep_Deck
    End Enum
    ' mesh_layer
    Public Enum MESHLAYER
        SINGLE_LAYER_MESH = 1
        DOUBLE_LAYER_MESH = 2
    End Enum
    ' spanType
    Public Enum spantype
        SS = spanType_index.stSINGLE
        dS = spanType_index.stDOUBLEorCONTINUOUS
    End Enum
    ' deck_LongShearMeth
    Public Enum LONGSHEARMETHOD
        M_K = en_longShearMeth.mk
        PARTIAL_SHEAR_CONNECTION = en_longShearMeth.PartialInteraction
    End Enum
End Class
