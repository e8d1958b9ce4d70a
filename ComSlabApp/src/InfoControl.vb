''' <summary>
''' Shows one message string, set by the caller through InitMessageLabel.
''' </summary>
Public Class InfoControl
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitMessageLabel(ByVal msg As String)
        m_UltraMessageLbl.Value = msg
    End Sub
End Class
