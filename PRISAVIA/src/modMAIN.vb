Public Module modMAIN
    Public Sub Main()

        ' Errors do not stop startup, because a failing statement is skipped and the next one
        ' runs.
        On Error Resume Next
        ReDim Europsfdata(20)
        ReDim ConcreteData(20)
        ' Str puts a leading space before non-negative numbers, so version 4.0 gives " 4. 0".
        Ver = Str(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart) & "." & _
        Str(FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart)
        IssueDate = "NOT ISSUED"

        DataSaveD = False
        AnFlag = False
        InFlag = False
        Dim temp As Single = 0
        Dim temp0 As Single = 0
        Dim temp1 As Single = 0
        Dim NXF As Integer

        MyAppPath = My.Application.Info.DirectoryPath
        envfile = MyAppPath & "\Data\"

        iStarting = True 'Flag to check if it is the starting process
        nDiv = nPoints - 1
        curProject.version = curVersion

        Exit Sub

Err_Handler:

        lError_Code = Err.Number               'This event will give the erroor number.
        lError_Message = Err.Description         'This event will give the error description.
        lError_Source = "Sub: Main Module: Main.vb"
        Reset()                  'Close all open files.

    End Sub
End Module
