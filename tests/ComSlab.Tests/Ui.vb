Imports System.Threading

' Window tests run one at a time on a single UI thread with its own message loop, as the program's are.
<CollectionDefinition("Program state", DisableParallelization:=True)>
Public Class ProgramStateCollection
End Class

Friend Module Ui
    Private ReadOnly m_host As Control = StartHost()

    Private Function StartHost() As Control
        Dim ready As New ManualResetEvent(False)
        Dim host As Control = Nothing
        Dim loopThread As New Thread(Sub()
                                         host = New Control()
                                         Dim handle = host.Handle
                                         ready.Set()
                                         Application.Run()
                                     End Sub)
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.IsBackground = True
        loopThread.Start()
        ready.WaitOne()
        Return host
    End Function

    Public Sub Run(action As Action)
        Dim failure As Exception = Nothing
        m_host.Invoke(Sub()
                          Try
                              action()
                          Catch ex As Exception
                              failure = ex
                          End Try
                      End Sub)
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
    End Sub

    ' Raises an event of a form from outside, as the form itself would.
    Public Sub Raise(source As Object, eventName As String)
        Dim handler = TryCast(source.GetType().GetField(eventName & "Event", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(source), [Delegate])
        handler?.DynamicInvoke()
        Application.DoEvents()
    End Sub

    ' Runs an action and answers the message boxes it shows, in turn (OK once the answers run out);
    ' returns their texts.
    Public Function Answering(action As Action, ParamArray answers() As DialogResult) As List(Of String)
        Dim texts As New List(Of String)
        Dim pending As New Queue(Of DialogResult)(answers)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                                           texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
                                           box.DialogResult = If(pending.Count > 0, pending.Dequeue(), DialogResult.OK)
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ' The main window as the program starts it, unlocked as a valid registration unlocks it.
    Public Function StartUnlocked() As ComSlabApp.MainForm
        Dim main As New ComSlabApp.MainForm
        main.Show()
        Application.DoEvents()
        Raise(Application.OpenForms.OfType(Of ComSlabApp.Dialogs.RegForms.PackageRegistrationDialog_MelneNia).Single(), "IsValid")
        Return main
    End Function

    ' Starts the main window on a new project of the code, and leaves a project of the default code after.
    Public Sub WithMainWindow(code As String, job As Action(Of ComSlabApp.MainForm))
        Run(Sub()
                ControllerTests.NewProjectOf(code)
                Dim main = StartUnlocked()
                Try
                    job(main)
                Finally
                    Close()
                    ControllerTests.NewProjectOf(ProjectManager.Defaults.DefaultDesignCode)
                End Try
            End Sub)
    End Sub

    ' The first menu or toolbar item the toolbars manager built for a tool.
    Public Function Item(main As ComSlabApp.MainForm, key As String) As ToolStripItem
        Dim props = main.m_ToolbarsManager.Tools(key).SharedProps
        Return CType(props.GetType().GetField("Items", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(props), List(Of ToolStripItem)).First()
    End Function

    ' Clicks a tool as the user does.
    Public Sub Click(main As ComSlabApp.MainForm, key As String)
        Item(main, key).PerformClick()
        Application.DoEvents()
    End Sub

    ' Closes the registration dialog, which ends the main window as at the program's end.
    Public Sub Close()
        ProjectManager.ProjectChanged = False
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
        Application.DoEvents()
    End Sub
End Module
