''' <summary>
''' Branding, colours and the embedded data files of the program. Each file under Resources is
''' embedded as "folder/file name", e.g. "DXF Profiles/CF 60.dxf", and looked up without regard
''' to case.
''' </summary>
Public Module MelneNiaResourcesManager

    Public ReadOnly Property Client As SciMelneNiaUIClient = SciMelneNiaUIClient.MelneNia
    ' Lower end of the typical bar yield range under Eurocode and AS/NZS 2327 (N/mm²).
    Public ReadOnly Property MinBar_py As Single = 400
    Public ReadOnly Property Version As String = "9.0.0"
    Public ReadOnly Property Version2 As String = "9.0"
    Public ReadOnly Property MainInterfaceTitle As String = "MelneNia"
    Public ReadOnly Property SoftwareName As String = "MelneNia composite slab design"
    Public ReadOnly Property ReportTitle As String = "MelneNia composite slab design"
    Public ReadOnly Property ContactEmail As String = "support@melnenia.example"
    Public ReadOnly Property ContactPhone As String = "+00 000 000 0000"
    Public ReadOnly Property RegErrorMsg As String = "The software could not be registered. Please check the e-mail address and unlocking key, or contact " & ContactEmail & "."

    Public ReadOnly Property MainBackground As Color = Color.FromArgb(226, 234, 243)
    Public ReadOnly Property PanelBackground As Color = Color.FromArgb(239, 244, 250)
    Public ReadOnly Property TabBackground As Color = Color.FromArgb(208, 220, 234)
    Public ReadOnly Property TabForeColor As Color = Color.FromArgb(40, 40, 40)
    Public ReadOnly Property TabActiveBackground As Color = Color.FromArgb(31, 78, 121)
    Public ReadOnly Property TabActiveForeColor As Color = Color.White
    Public ReadOnly Property MenuForeColor As Color = Color.Black
    Public ReadOnly Property ExplorerBarBackground As Color = Color.FromArgb(31, 78, 121)
    Public ReadOnly Property ExplorerBarForeColor As Color = Color.White

    ' The help file, a plain HTML page beside the program, opened by the system's viewer. Mono's
    ' shell execute can't open a document on Linux, so there the desktop's opener is run with it.
    Public ReadOnly Property MelneNia9_HelpFile As Diagnostics.ProcessStartInfo
        Get
            Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MelneNia9.html")
            If Environment.OSVersion.Platform = PlatformID.Unix Then Return New Diagnostics.ProcessStartInfo("xdg-open", """" & file & """")
            Return New Diagnostics.ProcessStartInfo(file) With {.UseShellExecute = True}
        End Get
    End Property

    ' A blank placeholder icon.
    Public ReadOnly Property SoftwareIcon As Icon
        Get
            Using s As Stream = GetResourceStream("MelneNia.ico", "Images")
                Return New Icon(s)
            End Using
        End Get
    End Property

    ' A blank placeholder banner.
    Public ReadOnly Property AboutTopBanner As Image
        Get
            Return New Bitmap(420, 70)
        End Get
    End Property

    ''' <summary>
    ''' The embedded file as a seekable stream, or Nothing when there is none of that name.
    ''' </summary>
    Public Function GetResourceStream(ByVal name As String, ByVal folder As String) As Stream
        Dim asm As Reflection.Assembly = GetType(MelneNiaResourcesManager).Assembly
        Dim key As String = folder & "/" & name
        Dim found As String = asm.GetManifestResourceNames().FirstOrDefault(Function(n) String.Equals(n.Replace("\"c, "/"c), key, StringComparison.OrdinalIgnoreCase))
        If found Is Nothing Then Return Nothing
        Return asm.GetManifestResourceStream(found)
    End Function

    Public Function GetResourceFile(ByVal name As String, ByVal folder As String) As StreamReader
        Dim s As Stream = GetResourceStream(name, folder)
        If s Is Nothing Then Return Nothing
        Return New StreamReader(s)
    End Function

End Module
