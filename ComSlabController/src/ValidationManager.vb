' Clears the error lists, then validates structure, loading and design in turn.
Partial Public Module ValidationManager
    Public Sub ProjectVlidate()
        ProjectManager.ClearErrorLists()
        ValidateStructure()
        ValidateLoading()
        ValidateDesign()
    End Sub
End Module
