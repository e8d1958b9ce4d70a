Namespace My.Resources
    ' The program's images, read from BrimelixResources.resx.
    Friend Module BrimelixResources
        ''' <summary>
        ''' The base name must match the embedded resource file in this assembly. If it does not, no
        ''' image in the module can be read.
        ''' </summary>
        Private ReadOnly m_manager As New Global.System.Resources.ResourceManager("ComSlabApp.BrimelixResources", GetType(BrimelixResources).Assembly)

        ''' <summary>
        ''' Every property below goes through this helper. A name with no entry in the resources
        ''' gives Nothing, and an entry that is not a Bitmap makes the cast throw.
        ''' </summary>
        Private Function Image(ByVal name As String) As Global.System.Drawing.Bitmap
            Return CType(m_manager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        ''' <summary>
        ''' Each property passes its own text as the key. Lookups are case-sensitive, so renaming a
        ''' property or a resource without the other breaks that image.
        ''' </summary>
        Friend ReadOnly Property analyse As Global.System.Drawing.Bitmap
            Get
                Return Image("analyse")
            End Get
        End Property
        Friend ReadOnly Property Codes As Global.System.Drawing.Bitmap
            Get
                Return Image("Codes")
            End Get
        End Property
        Friend ReadOnly Property Globe As Global.System.Drawing.Bitmap
            Get
                Return Image("Globe")
            End Get
        End Property
        Friend ReadOnly Property HelpCenter As Global.System.Drawing.Bitmap
            Get
                Return Image("HelpCenter")
            End Get
        End Property
        Friend ReadOnly Property message As Global.System.Drawing.Bitmap
            Get
                Return Image("message")
            End Get
        End Property
        Friend ReadOnly Property passed As Global.System.Drawing.Bitmap
            Get
                Return Image("passed")
            End Get
        End Property
        Friend ReadOnly Property failed As Global.System.Drawing.Bitmap
            Get
                Return Image("failed")
            End Get
        End Property
        Friend ReadOnly Property icon_email As Global.System.Drawing.Bitmap
            Get
                Return Image("icon_email")
            End Get
        End Property
        Friend ReadOnly Property icon_keys As Global.System.Drawing.Bitmap
            Get
                Return Image("icon_keys")
            End Get
        End Property
    End Module
End Namespace
