Namespace My.Resources
    ''' <summary>
    ''' The status images of the model: blank placeholders.
    ''' </summary>
    Friend Module Resource
        Friend ReadOnly Property passed As New Bitmap(16, 16)
        Friend ReadOnly Property failed As New Bitmap(16, 16)
        Friend ReadOnly Property [error] As New Bitmap(16, 16)
        Friend ReadOnly Property warning As New Bitmap(16, 16)
    End Module
End Namespace
