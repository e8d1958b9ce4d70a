Namespace lorvaraEurocodeTypes.common
    Partial Public Class types
        ''' <summary>
        ''' lorvara_EC_Types declares nothing itself; all of its members come from Types_base.
        ''' </summary>
        Public Class lorvara_EC_Types
            Inherits Types_base
        End Class
    End Class
End Namespace
