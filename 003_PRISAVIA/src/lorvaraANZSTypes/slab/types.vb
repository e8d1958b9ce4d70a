Namespace lorvaraANZSTypes.slab
''' <summary>
''' Declares no members; it supplies only this type name here.
''' </summary>
Public Class types
End Class
End Namespace
