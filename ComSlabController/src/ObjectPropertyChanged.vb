''' <summary>
''' Base of the input sections: raises PropertyChanged under the name a subclass gives, which is
''' the name validation is routed by and not always the property's own.
''' </summary>
Public Class ObjectPropertyChanged
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyProperty(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>
    ''' Stores a changed value, marks the project changed and notifies under name; an equal value
    ''' does nothing.
    ''' </summary>
    Protected Sub SetField(ByRef field As Double, ByVal value As Double, ByVal name As String)
        If field = value Then Return
        field = value
        ProjectManager.ProjectChanged = True
        NotifyProperty(name)
    End Sub
End Class
