Namespace lorvaraEurocodeTypes.common
    ''' <summary>
    ''' Declares no members; each of these namespaces holds its own empty types class.
    ''' </summary>
    Public Class types
    End Class
End Namespace

Namespace lorvaraEurocodeTypes.beam
    Public Class types
    End Class
End Namespace

Namespace lorvaraEurocodeTypes.slab
    Public Class types
    End Class
End Namespace
