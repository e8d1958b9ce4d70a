''' <summary>
''' The program's own settings kept in the user's registry key.
''' </summary>
Public Class RegistryManager
    ''' <summary>
    ''' True when the key's Debug value is 1, which turns on the analysis log.
    ''' </summary>
    Public Shared Function CheckISDebug() As Boolean
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MelneNia")
            Return key IsNot Nothing AndAlso CStr(key.GetValue("Debug", "0")) = "1"
        End Using
    End Function
End Class
