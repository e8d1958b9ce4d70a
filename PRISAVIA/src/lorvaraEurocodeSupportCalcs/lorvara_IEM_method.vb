Namespace lorvaraEurocodeSupportCalcs
''' <summary>
''' The Eurocode continuous slab solver is the same iterative EI model as the AS/NZS one.
''' </summary>
Public Class lorvara_IEM_method
    Inherits lorvaraANZSSupportCalcs.lorvara_IEM_method
End Class

''' <summary>
''' Simply supported beam with point loads at the nodes, as the AS/NZS one.
''' </summary>
Public Class lorvara_cls_Beam_Analyse_PL
    Inherits lorvaraANZSSupportCalcs.lorvara_cls_Beam_Analyse_PL
End Class
End Namespace
