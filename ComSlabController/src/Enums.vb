''' <summary>
''' The numbered choices of the inputs, as the engine and the defaults number them.
''' </summary>
Public Module Enums
    ''' <summary>SpanData.SpanType, the engine's spanType.</summary>
    Public Enum Spantype
        Cantilever_one_end = 0
        SingleSpan = 1
        DoubleSpan = 2
        MultipleSpan = 3
    End Enum

    ''' <summary>
    ''' FireDesign.Fire_Meth. Under BS5950 1 is Fire Engineering (mesh, deck and bar) and 2 Simple;
    ''' the method the deep decks are set to is 1.
    ''' </summary>
    Public Enum Fire_Meth
        Fire_Eng = 1
        Mesh_Deck = 1
        Simple = 2
    End Enum

    ''' <summary>Mesh_Fiber_Data.Slab_ReinFType.</summary>
    Public Enum ReinforcementType
        Fibre = 0
        SteelMesh = 1
    End Enum

    ''' <summary>
    ''' Continuity of the slab over its supports (SpanData.ConcreteSpanType 1 end, 2 internal span;
    ''' SpanData.ConType 2 continuous).
    ''' </summary>
    Public Enum ConcreteSpanType
        SingleSpan = 1
        DoubleSpan = 2
        MultipleSpan = 3
    End Enum

    ''' <summary>ConcreteData.Slab_Type.</summary>
    Public Enum ConcreteType
        NormalWeight = 0
        LightWeight = 1
        SolidBlock = 2
    End Enum

    ''' <summary>The engine's slab_reinfType numbering.</summary>
    Public Enum ComdeckCover__SlabReinFType
        SLAB_REINF_MESH = 1
        SLAB_REINF_FIBRE = 0
    End Enum

    ''' <summary>The engine's slab_type.</summary>
    Public Enum PrisaviaProject_Cover__Slab_Type
        SLAB_NORMAL = 0
        SLAB_LIGHTWEIGHT = 1
    End Enum
End Module

''' <summary>
''' Lenient conversions of input text: anything that does not parse gives 0.
''' </summary>
Public Class Utilities
    Public Shared Function ToDouble(ByVal value As Object) As Double
        Dim d As Double
        Double.TryParse(Convert.ToString(value), d)
        Return d
    End Function
    Public Shared Function ToInteger(ByVal value As Object) As Integer
        Dim i As Integer
        Integer.TryParse(Convert.ToString(value), i)
        Return i
    End Function
End Class

Namespace MetalDeckControl
    Public Module GDAcompflor
        ''' <summary>The number of stations of the engine's fire result tables.</summary>
        Public ReadOnly Property cNumStation As Integer
            Get
                Return Global.PRISAVIA.modGLB.FireCalcPoints
            End Get
        End Property
    End Module
End Namespace
