''' <summary>
''' The validation messages of the three input tabs. ErrorList is the list the message grid shows:
''' the one the main window last chose, or all three together until it chooses one.
''' </summary>
Public Module MessageManager
    Public ReadOnly Property errorImg As Bitmap = My.Resources.Resource.error
    Public ReadOnly Property warningImg As Bitmap = My.Resources.Resource.warning
    Public ReadOnly StructureErrorList As New List(Of ErrorMessage)
    Public ReadOnly LoadingErrorList As New List(Of ErrorMessage)
    Public ReadOnly DesignErrorList As New List(Of ErrorMessage)
    ''' <summary>
    ''' True once a forward tab change has been stopped by warnings, so the next one goes through.
    ''' </summary>
    Public IsSecondTime As Boolean
    Private m_errorList As List(Of ErrorMessage)

    Public Property ErrorList As List(Of ErrorMessage)
        Get
            If m_errorList IsNot Nothing Then Return m_errorList
            Return AllMessages()
        End Get
        Set(value As List(Of ErrorMessage))
            m_errorList = value
        End Set
    End Property

    ''' <summary>
    ''' The first message in list for propName, or Nothing.
    ''' </summary>
    Public Function GetMessage(ByVal list As List(Of ErrorMessage), ByVal propName As String) As ErrorMessage
        Return list.FirstOrDefault(Function(m) m.PropertyName = propName)
    End Function

    ''' <summary>
    ''' Whether list (without one, any of the three lists) holds an error.
    ''' </summary>
    Public Function hasError(Optional ByVal list As List(Of ErrorMessage) = Nothing) As Boolean
        Return HasType(list, ErrorMessage.ErrorType.Error)
    End Function
    Public Function hasWarning(Optional ByVal list As List(Of ErrorMessage) = Nothing) As Boolean
        Return HasType(list, ErrorMessage.ErrorType.Warning)
    End Function
    Private Function HasType(ByVal list As List(Of ErrorMessage), ByVal type As ErrorMessage.ErrorType) As Boolean
        If list Is Nothing Then list = AllMessages()
        Return list.Any(Function(m) m.Type = type.ToString())
    End Function
    Private Function AllMessages() As List(Of ErrorMessage)
        Return StructureErrorList.Concat(LoadingErrorList).Concat(DesignErrorList).ToList()
    End Function
End Module

''' <summary>
''' One validation message. Type holds the ErrorType's name; PropertyName the input it is about;
''' No is the row number the message grid gives it.
''' </summary>
Public Class ErrorMessage
    Public Enum ErrorType
        [Error]
        Warning
        Message
    End Enum

    Public Property Type As String
    Public Property Description As String
    Public Property Source As String
    Public Property No As Integer
    Public Property PropertyName As String
    Public Property Img As Bitmap
End Class
