Imports System.Reflection
Imports ComSlabApp.Dialogs.RegForms

' File jobs, dialogs and registration from the main window, through its menu tools.
<Collection("Program state")>
Public Class FileAndDialogTests
    ''' <summary>
    ''' These flags select private instance fields, used to reach into the dialog form and into
    ''' FileDialog by reflection.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ' Runs an action and, once a window of type T (and of that type name) shows, lets answer work on it (once);
    ' a failing answer closes the window and is thrown once the action is over.
    Private Shared Sub Meeting(Of T As Form)(action As Action, answer As Action(Of T), Optional typeName As String = Nothing)
        ' The Tick handler captures done and failure. done limits answer to one call, because the
        ' timer keeps ticking until it is disposed.
        Dim done As Boolean, failure As Exception = Nothing
        ' A Windows Forms timer ticks through the message loop, so it keeps ticking while action
        ' is blocked in a modal dialog's loop. That lets the handler find and work on the dialog.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The search runs on every tick. It takes the first visible
                                       ' form of type T, narrowed by exact type name when typeName
                                       ' is given.
                                       Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (typeName Is Nothing OrElse x.GetType().Name = typeName))
                                       If done OrElse f Is Nothing Then Return
                                       done = True
                                       Try
                                           answer(f)
                                       Catch ex As Exception
                                           ' The failure is kept and the window closed, so a modal
                                           ' window returns and action can finish instead of
                                           ' waiting forever.
                                           failure = ex
                                           f.Close()
                                       End Try
                                   End Sub
            ' The timer is started before action, so polling is already under way when action
            ' shows its window.
            timer.Start()
            action()
        End Using
        ' The exception is rethrown after the timer is disposed, keeping answer's message and the
        ' original as the inner exception. If no window ever shows, answer never runs and nothing
        ' is thrown.
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ' Answers the file dialog an action shows with a path, as typing it and pressing Open or Save does.
    Private Shared Sub AnsweringFile(action As Action, path As String)
        Meeting(Of Form)(action, Sub(f)
                                     ' The matched form's private owner field is taken as the
                                     ' FileDialog. Its private file-name box and Open/Save button
                                     ' are read by field name, so the lookup fails inside answer
                                     ' if either field is missing.
                                     Dim dlg = f.GetType().GetField("owner", Hidden).GetValue(f)
                                     Dim box = CType(GetType(FileDialog).GetField("fileNameComboBox", Hidden).GetValue(dlg), ComboBox)
                                     Dim openSave = CType(GetType(FileDialog).GetField("openSaveButton", Hidden).GetValue(dlg), Button)
                                     ' The folder first, then the name: the dialog may open in a folder that is gone.
                                     For Each part In {IO.Path.GetDirectoryName(path), IO.Path.GetFileName(path)}
                                         ' The part is typed into the box, then the button is
                                         ' clicked, once for each of the two parts.
                                         box.Text = part
                                         openSave.PerformClick()
                                     Next
                                 End Sub, "DialogForm")
    End Sub

    Private Shared Function TempProject(name As String) As String
        ' Any earlier copy is deleted, so a later File.Exists check can only pass on a file this
        ' test wrote. File.Delete does not throw for an absent file.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), name & ".pmd")
        IO.File.Delete(file)
        Return file
    End Function

    <Fact>
    Public Sub SavedProjectOpensAgainWithItsInputs()
        Dim file = TempProject("FileJobs")
        Ui.Run(Sub()
                   Dim main = Ui.StartUnlocked()
                   Try
                       ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.4
                       ' The flag is set by hand so SaveAs has an unsaved change. Afterwards it
                       ' must read False, and the status bar must show the full path.
                       ProjectManager.ProjectChanged = True
                       AnsweringFile(Sub() Ui.Click(main, "SaveAs"), file)
                       Assert.True(IO.File.Exists(file))
                       Assert.False(ProjectManager.ProjectChanged)
                       Assert.Equal(file, main.m_StatusBar.Panels("FileName").Text)

                       ' new_toolBtn must drop the 3.4 span. Seeing it again after open, in the
                       ' project and in the span box, proves it came from the file.
                       Ui.Click(main, "new_toolBtn")
                       Assert.NotEqual(3.4, ProjectManager.Project.ComdeckStructure.Span.Span1)
                       AnsweringFile(Sub() Ui.Click(main, "open_toolBtn"), file)
                       Assert.Equal(3.4, ProjectManager.Project.ComdeckStructure.Span.Span1)
                       Assert.Equal("3.4", main.m_StructureControl.spanLength1Txt.Value.ToString())
                       Assert.Equal(file, main.m_StatusBar.Panels("FileName").Text)
                       Assert.Equal(ProjectManager.CurrentDesignCode.Name, main.m_StatusBar.Panels("Code").Text)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelAtTheSavePromptKeepsAChangedProjectOpen()
        Ui.Run(Sub()
                   Dim main = Ui.StartUnlocked()
                   Try
                       ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.7
                       ProjectManager.ProjectChanged = True
                       ' Exit on a changed project must raise exactly the save question, and
                       ' Cancel must leave the window visible.
                       Dim texts = Ui.Answering(Sub() Ui.Click(main, "Exit"), DialogResult.Cancel)
                       Assert.Equal({"Do you want to save changes to the current project?"}, texts)
                       Assert.True(main.Visible)
                       ' Cancel at the prompt before open must keep both the 3.7 span and the
                       ' changed flag.
                       Ui.Answering(Sub() Ui.Click(main, "open_toolBtn"), DialogResult.Cancel)
                       Assert.Equal(3.7, ProjectManager.Project.ComdeckStructure.Span.Span1)
                       Assert.True(ProjectManager.ProjectChanged)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub JobPropertiesReachTheProjectAndShowTheFile()
        Dim file = TempProject("JobProps")
        Ui.Run(Sub()
                   ' A fresh Eurocode project makes the later BS5950 choice a real code change.
                   ' The Finally block restores a project of the default code.
                   ControllerTests.NewProjectOf("Eurocode")
                   Dim main = Ui.StartUnlocked()
                   Try
                       ProjectManager.ProjectFilePath = file
                       ' Saving first gives the dialog a path to show. shown records the path and
                       ' format text before any field is edited.
                       Ui.Click(main, "save_toolBtn")
                       Dim shown As String = Nothing
                       Dim texts = Ui.Answering(Sub() Meeting(Of ComSlabApp.JobPropertyForm)(Sub() Ui.Click(main, "property_toolBtn"),
                                                    Sub(f)
                                                        shown = f.filePathTxt.Text & "|" & f.formatTxt.Text
                                                        f.clientNameTxt.Text = "Client A"
                                                        f.jobReferenceTxt.Text = "R-1"
                                                        f.jobNumberTxt.Text = "42"
                                                        f.calcsBytxt.Text = "AB"
                                                        f.companyNameTxt.Text = "Firm"
                                                        f.noteTxt.Text = "Note"
                                                        ' Choosing BS5950 here must carry through to the job
                                                        ' properties, the current code, the UK locale and
                                                        ' the status bar. Exactly one text is expected while
                                                        ' the dialog is answered OK.
                                                        f.standardCb.Text = "BS5950"
                                                        f.okBtn.PerformClick()
                                                    End Sub), DialogResult.OK)
                       Assert.Equal(file & "|XML version 1.0", shown)
                       Assert.Single(texts)
                       With ProjectManager.Project.Job_Props
                           Assert.Equal({"Client A", "R-1", "42", "AB", "Firm", "Note", "BS5950"}, {.Client_Name, .Reference, .Number, .Calcs_by, .Company_Name, .Notes, .curProject_iCode})
                       End With
                       Assert.Equal("BS5950", ProjectManager.CurrentDesignCode.Name)
                       Assert.Equal("UK", ProjectManager.CurrentLocal.Name)
                       Assert.Equal("BS5950", main.m_StatusBar.Panels("Code").Text)
                   Finally
                       Ui.Close()
                       ControllerTests.NewProjectOf(ProjectManager.Defaults.DefaultDesignCode)
                   End Try
               End Sub)
    End Sub

    ' A code change taken back with Cancel after an accepted one leaves the stored code and its locale.
    <Fact>
    Public Sub CancellingASecondCodeChangeKeepsTheCodeAndItsLocale()
        Ui.WithMainWindow("Eurocode", Sub(main)
                   Dim locale = ProjectManager.CurrentLocal.Name
                   ' Two successive standard choices come before OK, and the answers are given in
                   ' the order OK, Cancel. Both the code name and the locale name read beforehand
                   ' must be unchanged afterwards.
                   Ui.Answering(Sub() Meeting(Of ComSlabApp.JobPropertyForm)(Sub() Ui.Click(main, "property_toolBtn"),
                                    Sub(f)
                                        f.standardCb.Text = "AS/NZS 2327"
                                        f.standardCb.Text = "BS5950"
                                        f.okBtn.PerformClick()
                                    End Sub), DialogResult.OK, DialogResult.Cancel)
                   Assert.Equal("Eurocode", ProjectManager.CurrentDesignCode.Name)
                   Assert.Equal(locale, ProjectManager.CurrentLocal.Name)
                              End Sub)
    End Sub

    <Fact>
    Public Sub PreferencesChooseATemplateThatNewOpensAndCheckForUpdates()
        Dim file = TempProject("Template")
        Ui.Run(Sub()
                   Dim main = Ui.StartUnlocked()
                   Try
                       ' The span 3.9 is saved into the template file, so a later New can be told
                       ' apart from factory defaults by its span.
                       ProjectManager.Project.ComdeckStructure.Span.Span1 = 3.9
                       ProjectManager.ProjectFilePath = file
                       Ui.Click(main, "Save")
                       Dim texts = Ui.Answering(Sub() Meeting(Of ComSlabApp.PreferencesForm)(Sub() Ui.Click(main, "Preferences"),
                                                    Sub(f)
                                                        ' Find searches all nested containers by name, and
                                                        ' Single requires exactly one match.
                                                        CType(f.Controls.Find("fromTemplateRd", True).Single(), RadioButton).Checked = True
                                                        ' The Browse file dialog is met by a second Meeting
                                                        ' timer nested inside this answer. The outer
                                                        ' handler's done flag keeps it from running answer
                                                        ' again meanwhile.
                                                        AnsweringFile(Sub() CType(f.Controls.Find("m_btnBrowse", True).Single(), Button).PerformClick(), file)
                                                        CType(f.Controls.Find("manualUpdateRd", True).Single(), RadioButton).Checked = True
                                                        ' Update is pressed after choosing manual updates.
                                                        ' The only text expected is the latest-version
                                                        ' message, and GetUpdateMode must then read False.
                                                        f.updateBtn.PerformClick()
                                                        f.acceptBtn.PerformClick()
                                                    End Sub))
                       Assert.Equal({"You have the latest version of " & ComSlabRes.MelneNiaResourcesManager.SoftwareName & "."}, texts)
                       Assert.False(ProjectManager._rpu.GetUpdateMode)
                       Assert.Equal(file, ComSlabApp.My.MySettings.Default.TemplatePath)

                       ' With the template chosen, New must load the saved 3.9 span and still
                       ' leave ProjectFilePath empty, so the template is not taken as the
                       ' project's file.
                       Ui.Click(main, "new_toolBtn")
                       Assert.Equal(3.9, ProjectManager.Project.ComdeckStructure.Span.Span1)
                       Assert.Equal("", ProjectManager.ProjectFilePath)
                       ' Once the template is deleted, New is expected to show the
                       ' missing-or-corrupt message, load a span other than 3.9 and turn
                       ' UseTemplate off.
                       IO.File.Delete(file)
                       texts = Ui.Answering(Sub() Ui.Click(main, "New"))
                       Assert.Equal({"Saved file for default values either cannot be found or is corrupt. Factory defaults have been loaded."}, texts)
                       Assert.NotEqual(3.9, ProjectManager.Project.ComdeckStructure.Span.Span1)
                       Assert.False(ComSlabApp.My.MySettings.Default.UseTemplate)
                   Finally
                       ' The template setting and the registration client are reset, so later
                       ' tests in the shared collection start without a template and with a new
                       ' client.
                       ComSlabApp.My.MySettings.Default.UseTemplate = False
                       ProjectManager._rpu = New LORVARA.RPU.Client.RegistrationClient
                       Ui.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionsTheLicenseeAndTheContactAboveItsOkButton()
        Ui.Run(Sub()
                   Dim main = Ui.StartUnlocked()
                   Try
                       ' The licensee label is expected to show the address registered here.
                       ProjectManager._rpu.RegisterSoftware("someone@example.com", False)
                       Dim shown As String() = Nothing
                       Dim okInside As Boolean
                       Meeting(Of ComSlabApp.AboutMelneNiaForm)(Sub() Ui.Click(main, "AboutComdeck"),
                           Sub(f)
                               shown = {f.appVer.Text, f.engVer.Text, f.GraphVer.Text, f.OwnerLbl.Text, f.lblContactEmail.Text, f.lblContactPhone.Text}
                               ' The button's client rectangle is mapped to screen and back into
                               ' the form's client coordinates. Rectangle.Contains then requires
                               ' the whole button to lie inside the form's client area.
                               okInside = f.ClientRectangle.Contains(f.RectangleToClient(f.OKButton.RectangleToScreen(f.OKButton.ClientRectangle)))
                               f.OKButton.PerformClick()
                           End Sub)
                       ' The engine and graphics labels are compared with the versions of the
                       ' PRISAVIA and GLib assemblies loaded by name.
                       Dim version = Function(name As String) Reflection.Assembly.Load(name).GetName().Version.ToString()
                       Assert.Equal({"9.0.0", version("PRISAVIA"), version("GLib"), "someone@example.com", "support@melnenia.example", "+00 000 000 0000"}, shown)
                       Assert.True(okInside)
                   Finally
                       ProjectManager._rpu = New LORVARA.RPU.Client.RegistrationClient
                       Ui.Close()
                   End Try
               End Sub)
    End Sub

    ' The software is never unlocked here: a new user meets the registration dialog of the client.
    <Theory>
    <InlineData(GetType(PackageRegistrationDialog_MelneNia))>
    <InlineData(GetType(PackageRegistrationDialog_ST))>
    <InlineData(GetType(PackageRegistrationDialog_RLD))>
    Public Sub RegistrationRefusesAMalformedEmailAndAnyKeyAndLeavesTheSoftwareLocked(dialog As Type)
        Ui.Run(Sub()
                   Dim reg = CType(Activator.CreateInstance(dialog), Form)
                   Dim unlocked As Boolean
                   ' unlocked turns True only if the dialog raises IsValid.
                   AddHandler CType(reg, PackageRegistrationDialog).IsValid, Sub() unlocked = True
                   Dim find = Function(name As String) reg.Controls.Find(name, True).Single()
                   Dim press = Function(name As String) Ui.Answering(AddressOf CType(find(name), Button).PerformClick)
                   Try
                       reg.Show()
                       CType(find("AgreeToTerms"), CheckBox).Checked = True
                       ' A blank email must give no text. The next address must give the invalid
                       ' message naming it, and the last one the validation-key message.
                       find("emailTxt").Text = " "
                       Assert.Empty(press("regBtn"))
                       find("emailTxt").Text = "someone@example"
                       Assert.Equal({"someone@example is invalid"}, press("regBtn"))
                       find("emailTxt").Text = "someone@example.com"
                       Assert.Equal({"You will shortly be sent a validation key by email. Please check your Inbox."}, press("regBtn"))
                       find("keytext").Text = "ABCD-1234-EFGH"
                       ' The typed key must give no text, leave IsValid unraised, keep the dialog
                       ' open and leave the software locked.
                       Assert.Empty(press("validateBtn"))
                       Assert.False(unlocked)
                       Assert.True(reg.Visible)
                       Assert.False(ProjectManager._rpu.IsSoftwareUnlocked())
                   Finally
                       reg.Close()
                       ' A new client replaces the one used here, so this registration does not
                       ' carry into later tests.
                       ProjectManager._rpu = New LORVARA.RPU.Client.RegistrationClient
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AtStartTheMainWindowWaitsHiddenAndCancellingTheRegistrationEndsTheProgram()
        Ui.Run(Sub()
                   Dim main As New ComSlabApp.MainForm
                   Try
                       main.Show()
                       ' DoEvents lets the window's start-up handling run before the open forms
                       ' are inspected.
                       Application.DoEvents()
                       Dim reg = Application.OpenForms.OfType(Of PackageRegistrationDialog_MelneNia).Single()
                       Assert.True(reg.Visible)
                       Assert.False(main.Visible)
                       ' Cancel on the registration dialog must end the program: no text is
                       ' gathered, and the main window is disposed.
                       Assert.Empty(Ui.Answering(AddressOf reg.cancelBtn.PerformClick))
                       Assert.True(main.IsDisposed)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub
End Class
