''' <summary>
''' The job details of a project. curProject_iCode and iLocale hold the names of its design code
''' (e.g. "BS5950", "Eurocode", "AS/NZS 2327") and locale, as the defaults spell them.
''' </summary>
Public Class JopProperties
    Public Property curProject_iCode As String
    Public Property iLocale As String
    Public Property Number As String
    Public Property Reference As String
    Public Property Client_Name As String
    Public Property Company_Name As String
    Public Property Calcs_by As String
    Public Property Notes As String

    Public Sub New()
        If ProjectManager.CurrentDesignCode IsNot Nothing Then curProject_iCode = ProjectManager.CurrentDesignCode.Name
        If ProjectManager.CurrentLocal IsNot Nothing Then iLocale = ProjectManager.CurrentLocal.Name
    End Sub
End Class

''' <summary>
''' The version of the program a project was created with.
''' </summary>
Public Class SoftwareVersionProperties
    Public Property Version As String = ComSlabRes.MelneNiaResourcesManager.Version
End Class
