' Declares an empty class, nested in types, that only inherits Types_base.
Namespace lorvaraANZSTypes.common
Partial Public Class types
    Public Class lorvara_ANZS_Types
        Inherits Types_base

        Public Sub New()
        End Sub
    End Class

End Class
End Namespace
