''' <summary>
''' The results of one analysis: the construction, normal, serviceability and fire stages.
''' </summary>
Public Class SciStages
    Public Property stageList As New List(Of SciStage)
End Class

''' <summary>
''' One design stage and its checks. A stage passes while no check's unity factor exceeds 1.0.
''' </summary>
Public Class SciStage
    Public Property Name As String
    Public Property Criterias As New List(Of SciCriteria)

    Public ReadOnly Property MaxUF As Double
        Get
            Return If(Criterias.Count = 0, 0.0, Criterias.Max(Function(c) c.UF))
        End Get
    End Property

    Public ReadOnly Property Pass As Bitmap
        Get
            Return If(MaxUF > 1.0, My.Resources.Resource.failed, My.Resources.Resource.passed)
        End Get
    End Property
End Class

''' <summary>
''' One check of a stage and its unity factor.
''' </summary>
Public Class SciCriteria
    Public Property Criteria As String
    Public Property UF As Double

    Public Sub New(ByVal name As String, ByVal value As Double)
        Criteria = name
        UF = value
    End Sub
End Class
