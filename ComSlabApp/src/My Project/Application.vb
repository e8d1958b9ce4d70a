Namespace My
    ' The start: the main window, created once the controller has its defaults and new project.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = New Global.ComSlabApp.MainForm
        End Sub
    End Class
End Namespace
