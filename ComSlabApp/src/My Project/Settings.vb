Namespace My
    ' The user's preferences: whether a new project starts from a saved template, and which.
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the one instance so that reads and writes from several threads are
        ''' serialized. Default always returns this same object.
        ''' </summary>
        Private Shared ReadOnly defaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default] As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The private constructor keeps Default as the only instance. The shutdown handler saves
        ''' the user-scoped values, so changes made during a run are kept only when that event runs.
        ''' </summary>
        Private Sub New()
            AddHandler My.Application.Shutdown, Sub() Save()
        End Sub

        ''' <summary>
        ''' The DefaultSettingValue attributes supply the values read before the user has saved
        ''' anything.
        ''' </summary>
        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("False")>
        Public Property UseTemplate As Boolean
            Get
                ' The indexer returns Object, so each getter casts the value back to the
                ' property's type.
                Return CType(Me("UseTemplate"), Boolean)
            End Get
            Set(value As Boolean)
                Me("UseTemplate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSetting(), Global.System.Configuration.DefaultSettingValue("")>
        Public Property TemplatePath As String
            Get
                Return CType(Me("TemplatePath"), String)
            End Get
            Set(value As String)
                Me("TemplatePath") = value
            End Set
        End Property
    End Class
End Namespace
