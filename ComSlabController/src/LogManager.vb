''' <summary>
''' The analysis log, written only in debug mode: the engine's inputs and results, one per line,
''' to FileName beside the project file, or in the user's documents folder for an unsaved project.
''' </summary>
Public Module LogManager
    Public isDebug As Boolean
    Public FileName As String = DateTime.Now.ToString("ssmmhhddMMyyyy") & ".txt"
    Private m_path As String

    ''' <summary>
    ''' Opens the log for an analysis. False, after telling the user, when in debug mode the log
    ''' cannot be written in either folder.
    ''' </summary>
    Public Function CheckLogFile() As Boolean
        m_path = Nothing
        If Not isDebug Then Return True
        Dim folders As New List(Of String)
        If ProjectManager.ProjectFilePath <> String.Empty Then folders.Add(IO.Path.GetDirectoryName(ProjectManager.ProjectFilePath))
        folders.Add(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
        For Each folder As String In folders
            Try
                Dim file As String = IO.Path.Combine(folder, FileName)
                IO.File.AppendAllText(file, "==== " & DateTime.Now.ToString() & " " & ProjectManager.ProjectName & vbCrLf)
                m_path = file
                Return True
            Catch ex As Exception
            End Try
        Next
        MessageBox.Show("The log file " & FileName & " cannot be written.", "Log File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function

    Public Sub WriteToLog(ByVal text As String)
        If m_path Is Nothing Then Return
        IO.File.AppendAllText(m_path, text & vbCrLf)
    End Sub
    Public Sub WriteToLog(ByVal name As String, ByVal value As Object)
        If m_path Is Nothing Then Return
        WriteToLog(name & ": " & Convert.ToString(value))
    End Sub
End Module
