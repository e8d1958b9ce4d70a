Namespace lorvaraANZSTypes.beam
''' <summary>
''' Declares no members; it supplies only this type name here.
''' </summary>
Partial Public Class types
End Class
End Namespace
