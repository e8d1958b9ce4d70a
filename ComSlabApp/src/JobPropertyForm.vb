' Edits the open project's job properties in a dialog: the design code, its locale, the
' descriptive job fields, and read-only details of the saved project file. loadData copies
' ProjectManager.Project.Job_Props into the controls. While it sets combo text, it detaches the
' combo selection handler so those values raise no confirmation prompt. Picking a code or locale
' asks the user to confirm and records the change in CodeChanged or LocaleChanged. okBtn_Click
' writes the fields back, resolves the current code and locale on ProjectManager, and raises its
' change notifications according to those flags. ShowMessage carries HTML help text about the
' hovered or selected entry.
Imports ComSlabController

Public Class JobPropertyForm
    ''' <summary>
    ''' Set at construction, before InitUI uses its code to fill the locale list; loadData reads it
    ''' again so later changes to the project are picked up.
    ''' </summary>
    Private m_Data As JopProperties = ProjectManager.Project.Job_Props
    ''' <summary>
    ''' These flags record confirmed changes made in this dialog; okBtn_Click uses them to decide
    ''' which ProjectManager notifications to raise.
    ''' </summary>
    Private CodeChanged As Boolean = False
    Private LocaleChanged As Boolean = False
    ''' <summary>
    ''' Carries HTML help text; cancel sends an empty string and OK sends a single space.
    ''' </summary>
    Public Event ShowMessage(ByVal msg As String)
    Public Sub New()
        InitializeComponent()
        InitUI()
    End Sub
    ''' <summary>
    ''' Reading the data on Load, not in the constructor, makes the form show the project as it is
    ''' when displayed.
    ''' </summary>
    Private Sub JobProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        loadData()
    End Sub
    Public Sub loadData()
        ' Detaching first means setting Text below cannot open the confirmation prompt for values
        ' that come from the project.
        RemoveHandler standardCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
        RemoveHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged

        m_Data = ProjectManager.Project.Job_Props
        standardCb.Text = m_Data.curProject_iCode
        localCb.Text = m_Data.iLocale

        clientNameTxt.Text = m_Data.Client_Name
        jobReferenceTxt.Text = m_Data.Reference
        jobNumberTxt.Text = m_Data.Number
        calcsBytxt.Text = m_Data.Calcs_by
        noteTxt.Text = m_Data.Notes
        companyNameTxt.Text = m_Data.Company_Name

        ' File details are filled only when the project has a saved path; otherwise those fields
        ' keep the text they already hold.
        loadFileInfo()

        ' Removing before adding means repeated calls to loadData attach the handler through
        ' AddHandler only once.
        RemoveHandler standardCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
        AddHandler standardCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
        RemoveHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
        AddHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
    End Sub
    Private Sub loadFileInfo()
        If ProjectManager.ProjectFilePath <> String.Empty Then
            filePathTxt.Text = ProjectManager.ProjectFilePath
            Dim fileInfo As IO.FileInfo = New IO.FileInfo(ProjectManager.ProjectFilePath)
            If fileInfo.Exists Then
                ' Bytes are divided by 1000 with default number formatting, so a 2,500-byte file
                ' shows "2.5 KB".
                fileSizeTxt.Text = (fileInfo.Length / 1000).ToString + " KB"
                ' The format text is fixed and not read from the file.
                formatTxt.Text = "XML version 1.0"
                createusingtxt.Text = ComSlabRes.MelneNiaResourcesManager.MainInterfaceTitle + " version " + ComSlabRes.MelneNiaResourcesManager.Version
                ' Both timestamps use the current culture's abbreviated month name and a 24-hour
                ' clock.
                dateCreatedtxt.Text = fileInfo.CreationTime.ToString("dd MMM yyyy, HH:mm")
                dateModifiedTxt.Text = fileInfo.LastWriteTime.ToString("dd MMM yyyy, HH:mm")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs from the constructor, so the locale list starts from the code stored in the project
    ''' then. Both combos use the item Name for value and display, so their Text is the name that
    ''' GetDesignCode and GetLocale look up.
    ''' </summary>
    Private Sub InitUI()
        standardCb.DataSource = ProjectManager.Defaults.DesignCodesList
        standardCb.ValueMember = "Name"
        standardCb.DisplayMember = "Name"
        localCb.DataSource = ProjectManager.Defaults.GetDesignCode(m_Data.curProject_iCode).LocalesList
        localCb.DisplayMember = "Name"
        localCb.ValueMember = "Name"

        Me.Icon = ComSlabRes.MelneNiaResourcesManager.SoftwareIcon
    End Sub
    ''' <summary>
    ''' One handler serves both combos, told apart by sender.
    ''' </summary>
    Private Sub m_cbStandard_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles localCb.SelectionChanged, standardCb.SelectionChanged
        If sender Is standardCb Then
            ' OK rebinds the locale list to the new code and selects its default locale; Cancel
            ' puts back the stored code.
            Dim dr As DialogResult = MessageBox.Show("Changing the current Code will reset the code and locale specific inputs, do you want to proceed?", "Warning", MessageBoxButtons.OKCancel)
            If dr = System.Windows.Forms.DialogResult.Cancel Then

                RemoveHandler standardCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                standardCb.Text = m_Data.curProject_iCode
                AddHandler standardCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                ' A confirmed code change earlier in this dialog rebound the locale list, so
                ' cancelling must rebind it to the stored code and restore the stored locale. Both
                ' flags are cleared because the display shows stored values again.
                If CodeChanged Then
                    RemoveHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                    localCb.DataSource = ProjectManager.Defaults.GetDesignCode(m_Data.curProject_iCode).LocalesList
                    localCb.DisplayMember = "Name"
                    localCb.ValueMember = "Name"
                    localCb.Text = m_Data.iLocale
                    AddHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                    CodeChanged = False
                    LocaleChanged = False
                End If
            Else
                RemoveHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                ' The locale list follows the code now shown in standardCb.
                localCb.DataSource = ProjectManager.Defaults.GetDesignCode(standardCb.Text).LocalesList
                localCb.DisplayMember = "Name"
                localCb.ValueMember = "Name"

                ' The new code's DefaultLocale is selected. LocaleChanged is set as well, so both
                ' notifications fire on OK.
                localCb.Text = ProjectManager.Defaults.GetDesignCode(standardCb.Text).DefaultLocale
                CodeChanged = True
                LocaleChanged = True

                AddHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
            End If
        ElseIf sender Is localCb Then
            Dim dr As DialogResult = MessageBox.Show("Changing the current Locale will reset the locale specific inputs, do you want to proceed?", "Warning", MessageBoxButtons.OKCancel)
            ' Cancel restores the stored locale name, not the locale picked before this selection.
            If dr = System.Windows.Forms.DialogResult.Cancel Then
                RemoveHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
                localCb.Text = m_Data.iLocale
                AddHandler localCb.SelectionChanged, AddressOf m_cbStandard_SelectedIndexChanged
            Else
                LocaleChanged = True
            End If
        End If
    End Sub
    Private Sub cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBtn.Click
        ' Nothing is written back to m_Data on cancel.
        RaiseEvent ShowMessage("")
        Me.Close()
    End Sub
    Private Sub okBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okBtn.Click
        ' Code and locale are stored by their displayed names, taken from the combo Text.
        m_Data.curProject_iCode = standardCb.Text
        m_Data.Notes = noteTxt.Text
        m_Data.Reference = jobReferenceTxt.Text
        m_Data.Number = jobNumberTxt.Text
        m_Data.Company_Name = companyNameTxt.Text
        m_Data.Client_Name = clientNameTxt.Text
        m_Data.Calcs_by = calcsBytxt.Text
        m_Data.iLocale = localCb.Text

        ' The code object is resolved by name first, then the locale is looked up inside that
        ' code, so the stored locale must belong to the stored code.
        ProjectManager.CurrentDesignCode = ProjectManager.Defaults.GetDesignCode(m_Data.curProject_iCode)
        ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(m_Data.iLocale)
        ' The form closes before the notifications, so ProjectManager handlers run with
        ' CurrentDesignCode and CurrentLocal already updated. The code notification runs before
        ' the locale one.
        Me.Close()

        If CodeChanged Then
            ProjectManager.CurrentCodeChanged()
        End If
        If LocaleChanged Then
            ProjectManager.CurrentLocaleChanged()
        End If

        RaiseEvent ShowMessage(" ")
    End Sub
    ''' <summary>
    ''' Also bound to SelectionChanged, so the help text follows every new selection as well as
    ''' hovering, and always describes the combo's current text.
    ''' </summary>
    Private Sub ControlsMouseHover(ByVal sender As Object, e As System.EventArgs) Handles standardCb.MouseHover, localCb.MouseHover, localCb.SelectionChanged, standardCb.SelectionChanged
        If sender Is localCb Then
            showLocalMsg(localCb.Text)
        ElseIf sender Is standardCb Then
            ShowDesignCodeMsg(standardCb.Text)
        End If
    End Sub
    ''' <summary>
    ''' Only these three exact names get a description; any other shows just the heading.
    ''' </summary>
    Private Sub ShowDesignCodeMsg(ByVal text As String)
        Dim msg As String = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Standard design:</span><br/>"

        If text = "BS5950" Then
            msg += "Design will be carried out in accordance with BS5950."
        ElseIf text = "Eurocode" Then
            msg += "Design will be carried out in accordance with the Eurocodes."
        ElseIf text = "AS/NZS 2327" Then
            msg += "Design will be carried out in accordance with AS/NZS 2327."
        End If

        RaiseEvent ShowMessage(msg)
    End Sub
    Private Sub showLocalMsg(ByVal text As String)
        Dim msg As String = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Locale:</span><br/>"
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.SciComSlab Then
            ' Locale notes are matched by position in the list of the code selected in this dialog, so they
            ' depend on the order of that list. This client uses at most four entries under
            ' Eurocode and two under BS5950; the other branch uses up to five and three. A name
            ' with no match shows only the heading.
            If standardCb.Text = "BS5950" Then
                If IsLocaleAt(text, 0) Then
                    msg += "Profile range available in New Zealand only."
                ElseIf IsLocaleAt(text, 1) Then
                    msg += "Profile range applicable to regions excluding UK and New Zealand."
                End If
            ElseIf standardCb.Text = "Eurocode" Then
                If IsLocaleAt(text, 0) Then
                    msg += "Profile range available in New Zealand only, design to UK National Annexes."
                ElseIf IsLocaleAt(text, 1) Then
                    msg += "Profile range applicable to regions excluding UK and New Zealand, design to UK National Annexes."
                ElseIf IsLocaleAt(text, 2) Then
                    msg += "Profile range available in Ireland, design carried out to Ireland()'s National Annexes."
                ElseIf IsLocaleAt(text, 3) Then
                    msg += "Profile range available in the Netherlands, design carried out to Netherlands’ National Annexes."
                End If
            End If
        Else
            ' In this branch every code other than BS5950, not only Eurocode, is matched against
            ' the five-entry note set.
            If standardCb.Text = "BS5950" Then
                If IsLocaleAt(text, 0) Then
                    msg += "Profile range available in the UK only."
                ElseIf IsLocaleAt(text, 1) Then
                    msg += "Profile range available in New Zealand only."
                ElseIf IsLocaleAt(text, 2) Then
                    msg += "Profile range applicable to regions excluding UK and New Zealand."
                End If

            Else
                If IsLocaleAt(text, 0) Then
                    msg += "Profile range available in the UK only, design to UK National Annexes."

                ElseIf IsLocaleAt(text, 1) Then

                    msg += "Profile range available in New Zealand only, design to UK National Annexes."

                ElseIf IsLocaleAt(text, 2) Then

                    msg += "Profile range applicable to regions excluding UK and New Zealand, design to UK National Annexes."

                ElseIf IsLocaleAt(text, 3) Then
                    msg += "Profile range available in Ireland, design carried out to Ireland()'s National Annexes."

                ElseIf IsLocaleAt(text, 4) Then
                    msg += "Profile range available in the Netherlands, design carried out to Netherlands’ National Annexes."

                End If
            End If
        End If
        RaiseEvent ShowMessage(msg)
    End Sub
    ''' <summary>
    ''' Returns False when index is past the end of the list, e.g. index 4 on a four-entry list;
    ''' otherwise it does an exact, case-sensitive name comparison.
    ''' </summary>
    Private Function IsLocaleAt(ByVal text As String, ByVal index As Integer) As Boolean
        ' Compares against the locale list of the code selected in this dialog.
        If index >= ProjectManager.Defaults.GetDesignCode(standardCb.Text).LocalesList.Count Then Return False
        Return text = ProjectManager.Defaults.GetDesignCode(standardCb.Text).LocalesList(index).Name
    End Function
    ''' <summary>
    ''' Hovering over a dropdown item describes that item, not the current selection; the element
    ''' context's string form is used as the name.
    ''' </summary>
    Private Sub standardCb_MouseEnterElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles standardCb.MouseEnterElement
        ShowDesignCodeMsg(e.Element.GetContext.ToString)
    End Sub
    ''' <summary>
    ''' The locale note is matched against the locale list of the code currently shown in
    ''' standardCb.
    ''' </summary>
    Private Sub localCb_MouseEnterElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles localCb.MouseEnterElement
        showLocalMsg(e.Element.GetContext.ToString)
    End Sub
End Class
