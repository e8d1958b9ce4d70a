''' <summary>
''' The customer build the program runs as (MelneNiaResourcesManager.Client). The code also names
''' this enum LorvaraMelneNiaUIClient and PelnoTiaFlorUIClient; those classes below only alias
''' its members. Values 2 and 3 are compared as numbers in the code, so they must not move.
''' </summary>
Public Enum SciMelneNiaUIClient
    MelneNia = 0
    SciComSlab = 1
    AsNz = 2
    Zenvofen = 3
    Galvotro = 4
    ZENRIFEN = 5
    Lordara = 6
    Light = 7
    Telrafen = 8
    Prilevex = 9
    SCI = 10
    kSciClientsoft = SCI
    SCIOman = 11
    BWIC = 12
    NZAB2 = 13
    NewZeland_F_D = 14
    SurceFloor = 15
    RoofLink = 16
    GenCom = 17
    SteelTimber = 18
    Ralrinex = 19
    WHI = 20
End Enum

Public NotInheritable Class LorvaraMelneNiaUIClient
    Public Const IBS As SciMelneNiaUIClient = SciMelneNiaUIClient.SCI
    Public Const LORVARAComslab As SciMelneNiaUIClient = SciMelneNiaUIClient.SciComSlab
    Public Const SurceFloor As SciMelneNiaUIClient = SciMelneNiaUIClient.SurceFloor
    Public Const RoofLink As SciMelneNiaUIClient = SciMelneNiaUIClient.RoofLink
    Public Const GenCom As SciMelneNiaUIClient = SciMelneNiaUIClient.GenCom
    Public Const SteelTimber As SciMelneNiaUIClient = SciMelneNiaUIClient.SteelTimber
    Public Const Ralrinex As SciMelneNiaUIClient = SciMelneNiaUIClient.Ralrinex
End Class

Public NotInheritable Class PelnoTiaFlorUIClient
    Public Const WHI As SciMelneNiaUIClient = SciMelneNiaUIClient.WHI
End Class

''' <summary>Engine spanType.</summary>
Public Enum LorvaraSpanTypes
    [Single] = 1
    [Double] = 2
    Multiple = 3
End Enum

''' <summary>Concrete Slab_Type, the engine's slab_type (0 NW, 1 LW).</summary>
Public Enum LorvaraConcTypes
    Normal = 0
    Lightweight = 1
End Enum

''' <summary>ConcreteSpanType, the engine's slab_continuity.</summary>
Public Enum LorvaraSlabSpanTypes
    Simple = 0
    EndSpan = 1
    InternalSpan = 2
End Enum

''' <summary>
''' Fire_Meth under Eurocode and AS/NZS 2327 (the engine's fire_EuroMeth). Under BS5950 (fire_Meth)
''' 1 is Fire Engineering, which like the Bar Method needs a bar, and 2 is Simple (mesh only).
''' </summary>
Public Enum LorvaraFireMTs
    MeshAndDeck = 0
    BarMeth = 1
    FibreAndDeck = 2
End Enum

''' <summary>Slab_ReinFType, the engine's slab_reinfType (0 fibre, 1 mesh).</summary>
Public Enum LorvaraSlabReinF
    Other = 0
    Mesh = 1
End Enum
