Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinToolbars
Imports ComSlabApp.Dialogs.RegForms
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win
Imports Infragistics.Win.Printing
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports ComSlabApp.Dialogs
Imports C1.Win.C1PrintDocument
Imports System.IO
Imports ComSlabRes
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Shared
Imports ComSlabController

''' <summary>
''' MainForm is core class of program
''' </summary>
''' <remarks></remarks>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "   Constructor"

#End Region

#Region "Toolbar Events"

    ''' <summary>
    ''' setup form when new project operation will be perform
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub newProject()
        '' load template if use template check is checked
        If My.MySettings.Default.UseTemplate Then
            '' check if template file exist
            ProjectManager.ProjectFilePath = My.MySettings.Default.TemplatePath
            ' When the saved template file is missing, this branch clears the template
            ' settings, shows a notice and loads the factory defaults, as openTemplate does.
            If System.IO.File.Exists(ProjectManager.ProjectFilePath) Then
                '' load template file
                openTemplate()
            Else
                '' if template is not exist then uncheck the use template check
                My.MySettings.Default.UseTemplate = False
                ' Clearing UseTemplate and TemplatePath means the next call to newProject
                ' skips the template branch and goes straight to the factory path.
                My.MySettings.Default.TemplatePath = String.Empty
                MessageBox.Show("Saved file for default values either cannot be found or is corrupt. Factory defaults have been loaded.", "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                newProject()
            End If
        Else
            ' Handlers are attached and old results cleared only when
            ' ProjectManager.newProject reports success, but the views are refreshed either
            ' way.
            If ProjectManager.newProject() Then
                '' project have been successufly created
                ' add handler to update view when the code was changed
                RemoveHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss
                ' Removing before adding keeps UpdateViewss subscribed only once, even when
                ' the same project object goes through here again. Removing a handler that was
                ' never added does nothing.
                AddHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss
                '' clear all result of previous project
                ClearResult()
            End If
            '' update all view when the project is created successufuly
            updateViews()
        End If
        ' The message grid is reset before validation runs again, so messages from the
        ' previous project are not shown against the new one.
        m_MessageControl.ResetGrid()
        '' update validate messages
        ValidationManager.ProjectVlidate()

        ' The next tab change that meets warnings must be blocked once before it is let
        ' through. Any flag left over from the previous project would skip that first stop.
        MessageManager.IsSecondTime = False

        '' enable all the tab except results tab
        UpdateTab()

        '' set the current profile to cut out the wasty local symbol 
        ProjectManager.setCurrentProfile()
    End Sub

    ''' <summary>
    ''' update all the view when the project is changed 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateViews()
        '' update information in menu according to the current project
        updateMenu()
        '' update form base on information on project
        m_StructureControl.LoadData()
        ' Each tab control reloads from ProjectManager.Project, so this must run after the
        ' project is created or opened.
        m_LoadingControl.LoadData()
        m_DesignControl.LoadData()
        m_ResultsControl.LoadData()
        ''Update information on status bar
        UpdateStatus()
        '' update graphs. The update graph's method is often slower than updat information one. 
        If Not isLocked Then
            ' The cross-section graph is not drawn while the software is locked. The other two
            ' graphs are always redrawn.
            m_CrossSectionGraph.showGraph()
        End If

        m_GeneralArrangementGraph.ShowGraph()
        m_LoadingGraph.showGraph()
    End Sub

    ''' <summary>
    ''' this method will be called when the job property button toolbar or the job property menu item is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub showJobProperties()
        ' A new dialog is built on each call, so this handler belongs only to this instance
        ' and goes away with it.
        Dim ProjProps As New JobPropertyForm
        '' add handler to update message when an error is present
        AddHandler ProjProps.ShowMessage, AddressOf m_infoControl.InitMessageLabel
        '' show the property dialog
        ProjProps.ShowDialog()
        ProjProps.Dispose()
    End Sub

    ''' <summary>
    ''' show prefenrences dialog
    ''' </summary>
    ''' <remarks></remarks>
    Sub showPreferences()
        '' initiate the preferences dialog
        Dim appPrefs As New PreferencesForm
        appPrefs.ShowDialog()
        appPrefs.Dispose()

    End Sub

    ''' <summary>
    ''' save current project
    ''' it will be called when the save menu item is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub saveProject()
        ProjectManager.saveXmlProject()

        '' update information on the  status bar 
        UpdateStatus()
    End Sub

    ''' <summary>
    ''' save project with a new file path
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub saveAsProject()
        ProjectManager.saveAsXmlProject()

        UpdateStatus()
    End Sub

    ''' <summary>
    ''' open a project file
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub openProject()

        '' if the present project have been changed then asking user if want to save changes or not
        If ProjectManager.ProjectChanged Then
            ' Yes saves first, No continues without saving, Cancel leaves the current project
            ' open.
            Dim ret As DialogResult = MessageBox.Show("Do you want to save changes to the current project?", "MelneNia", MessageBoxButtons.YesNoCancel, MessageBoxIcon.None)
            '' save the current project if the user want to save it
            If ret = Windows.Forms.DialogResult.Yes Then
                ProjectManager.saveXmlProject()
            ElseIf ret = Windows.Forms.DialogResult.Cancel Then
                ' Nothing has been opened yet, so returning here leaves the current project
                ' and views unchanged.
                Return
            End If
        End If

        '' open the project file
        ProjectManager.openXmlProject()

        '' processing to load the project when a project was chosen successfuly
        If ProjectManager.ProjectChanged Then
            '' add the code update handler 
            RemoveHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss
            ' ProjectChanged is true after openXmlProject only when a file was actually
            ' chosen. The same remove-then-add keeps a single subscription.
            AddHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss
            '' update view
            updateViews()
            ' Resetting IsSecondTime makes the first warning in the opened project block a
            ' forward tab change once.
            MessageManager.IsSecondTime = False
            '' update valdiate message
            m_MessageControl.ResetGrid()
            '' enable all tab that contain the results tab
            UpdateTab()
            '' set the current profile
            ProjectManager.setCurrentProfile()
            '' clear all result of the present project
            ClearResult()
        End If
    End Sub

    ''' <summary>
    ''' open templete when the "use template" check in the preferences form is checked
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub openTemplate()
        '' open the templete file
        Dim res As Integer = ProjectManager.openTemplate()

        '' show message when the project can not be loaded
        If res <> -1 Then

            '' uncheck the use template box
            My.MySettings.Default.UseTemplate = False
            '' set the template path empty
            My.MySettings.Default.TemplatePath = String.Empty
            ' The template settings are cleared before calling newProject, so that call takes
            ' the factory branch instead of coming back here. A result of -1 from
            ' ProjectManager.openTemplate is the success case.
            MessageBox.Show("Saved file for default values either cannot be found or is corrupt. Factory defaults have been loaded.", "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            '' create new project
            newProject()
        Else

            ' add the code update handler 
            RemoveHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss
            ' Only the success path attaches UpdateViewss. The failure path gets it through
            ' newProject.
            AddHandler ProjectManager.Project.CodeUpdated, AddressOf UpdateViewss

            '' updtate view
            updateViews()

            ' IsSecondTime is reset as for a new project, so warnings block the first forward
            ' tab change.
            MessageManager.IsSecondTime = False
            '' clear result of the project opend before
            ClearResult()
        End If

    End Sub
#End Region

#Region "Methods Update Display "
    ''' <summary>
    ''' update infor in the status
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateStatus()
        '' if the project is available then
        If ProjectManager.Project IsNot Nothing Then
            '' display the file path of the opend project
            m_StatusBar.Panels("FileName").Text = ProjectManager.ProjectFilePath
            '' display the project code
            m_StatusBar.Panels("Code").Text = ProjectManager.Project.Job_Props.curProject_iCode
        Else
            '' empty information of the file path and project code
            m_StatusBar.Panels("FileName").Text = ""
            ' With no project loaded, both panels are blanked so the previous file name and
            ' code are not left on show.
            m_StatusBar.Panels("Code").Text = ""
        End If
    End Sub

    ''' <summary>
    ''' update infor of tabs that contain the results tab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateTab()
        '' set the selected tab is the struture tab
        m_MainUltraTab.SelectedTab = m_StructuresTab.Tab
        '' disable the results tab
        m_MainUltraTab.Tabs(3).Enabled = False

        '' disable some function regard to print and print preview 
        m_ToolbarsManager.Tools("PrintReport").SharedProps.Enabled = False
        ' Tab index 3 is the results tab. The print and preview tools, both menu and toolbar
        ' forms, stay disabled until FillResult turns them back on.
        m_ToolbarsManager.Tools("PrintPreview").SharedProps.Enabled = False
        m_ToolbarsManager.Tools("print_toolBtn").SharedProps.Enabled = False
        m_ToolbarsManager.Tools("printPreview_toolBtn").SharedProps.Enabled = False
    End Sub

    ''' <summary>
    ''' update view when the code is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UpdateViewss(ByVal sender As Object, ByVal e As EventArgs)
        ' The signature matches the CodeUpdated event, so a change of design code reloads
        ' every view.
        updateViews()
    End Sub
#End Region


#Region "Menu and toolbar buttons  "

    ''' <summary>
    ''' close project
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CloseProject() As Boolean
        Return ProjectManager.CloseProject()
    End Function

    ''' <summary>
    ''' update information of all menu and toolbar button which regard to design code and locale 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub updateMenu()

        '' it is mean the event of menu and toolbars is disabled
        m_ToolbarsManager.EventManager.AllEventsEnabled = False
        ''For the design codes
        Dim codeCount As Integer = ProjectManager.DesignCodeList.Count - 1
        '' check each item of the design code menu with the information on the Project Manager class
        For i As Integer = 0 To codeCount

            '' the name of a design code
            Dim Name As String = ProjectManager.DesignCodeList(i)

            '' the button tool of the design code
            Dim buttonTool As StateButtonTool = CType(m_ToolbarsManager.Tools(Name + "_toolBtn"), StateButtonTool)

            '' the name of the button tool
            Dim popupMenu As String = ProjectManager.DesignCodeList(i) + "_PopUp"
            '' the button tool which has a drop down list
            Dim dropDown As PopupMenuTool = CType(m_ToolbarsManager.Tools(popupMenu), PopupMenuTool)

            ' Each name in DesignCodeList needs tools keyed "<name>_toolBtn" and
            ' "<name>_PopUp", or the casts here have no tool to work on.
            Dim buttonTool1 As PopupMenuTool = CType(m_ToolbarsManager.Tools("designCode_Popup"), PopupMenuTool)

            '' set the checkbox property 
            If Name = ProjectManager.CurrentDesignCode.Name Then
                ' Toolbar events are switched off for the whole method, so setting Checked
                ' here does not come back in as a user click.
                buttonTool.Checked = True
                '' set the selected design code when the menu is checked
                dropDown.SharedProps.Visible = True
                '' change the caption of the selected design code to the current caption
                buttonTool1.SharedProps.Caption = ProjectManager.CurrentDesignCode.Name

            Else
                '' set the uncheck design code
                buttonTool.Checked = False
                ' Only the current code's popup stays visible, so only its locales can be
                ' chosen.
                dropDown.SharedProps.Visible = False
            End If

        Next

        ' Locals
        Dim LocalCount As Integer = ProjectManager.CurrentDesignCode.LocalesList.Count - 1
        ''For the Locale
        For i As Integer = 0 To LocalCount
            '' the name of a locale
            Dim LocalName As String = ProjectManager.CurrentDesignCode.LocalesList(i).Name
            '' the name of the button tool
            Dim buttontoollocales As String = ProjectManager.CurrentDesignCode.Name + "_" + LocalName + "_toolBtn"
            '' the button tool 
            Dim buttonTool_locales As StateButtonTool = CType(m_ToolbarsManager.Tools(buttontoollocales), StateButtonTool)

            '' the button tool which has a drop down list
            Dim dropDown As PopupMenuTool = CType(m_ToolbarsManager.Tools(ProjectManager.CurrentDesignCode.Name + "_PopUp"), PopupMenuTool)

            '' set the checkbox property 
            If LocalName = ProjectManager.CurrentLocal.Name Then
                ' Locale tools are keyed "<code>_<locale>_toolBtn". The popup caption shows
                ' the locale that is current.
                buttonTool_locales.Checked = True
                dropDown.SharedProps.Caption = ProjectManager.CurrentLocal.Name
            Else
                ' Every other locale of the current code is unchecked, so at most one locale
                ' shows as checked.
                buttonTool_locales.Checked = False

            End If
        Next

        '' it is mean enable all the even of menu and toolbars is working
        m_ToolbarsManager.EventManager.AllEventsEnabled = True

    End Sub

#End Region

#Region "To handle events of the toolbar buttons "
    ''' <summary>
    ''' handle the tool click event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_ToolbarsManager_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs)

    End Sub

#End Region

#Region "Form Events - Form Closing"

    ''' <summary>
    ''' show graphics when the a selected tab is changed 
    ''' </summary>
    ''' <param name="tab"></param>
    ''' <remarks></remarks>
    Private Sub ShowGraphics(ByVal tab As Infragistics.Win.UltraWinTabControl.UltraTab)
        ' The structure and design tabs share one set of explorer groups.
        If tab Is m_StructuresTab.Tab OrElse tab Is m_DesignTab.Tab Then
            ShowStructureAndDesignGraphs()
        ElseIf tab Is m_LoadingTab.Tab Then
            ShowLoadingGraph()
        ElseIf tab Is m_ResultsTab.Tab Then
            ShowResultsGraph()
        End If
    End Sub

    ''' <summary>
    ''' validate each of the grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UltraTabControl2_SelectedTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles m_MainUltraTab.SelectedTabChanging

        '' do not change to the result tab when the project has not been analysed
        If e.Tab.Index = 3 AndAlso Not ProjectManager.DoAnalyse Then
            ' Tab index 3 is the results tab. It cannot be entered until
            ' ProjectManager.DoAnalyse is set. ClearResult sets it to False.
            e.Cancel = True
        Else
            ' validate message
            If Not notShowMessageWhenLoad Then
                '' validate message
                ValidationManager.ProjectVlidate()
                ' Validation is skipped while notShowMessageWhenLoad is True. In that case
                ' only the explorer groups are switched, in the Else below.
                Dim hasError As Boolean = False
                Dim hasWarning As Boolean = False
                ' change grid message according to the present tab
                If e.Tab Is m_StructuresTab.Tab Then
                    ' The grid list follows the tab being entered. Entering the results tab
                    ' leaves the current list as it is.
                    MessageManager.ErrorList = MessageManager.StructureErrorList
                ElseIf e.Tab Is m_LoadingTab.Tab Then
                    MessageManager.ErrorList = MessageManager.LoadingErrorList
                ElseIf e.Tab Is m_DesignTab.Tab Then
                    MessageManager.ErrorList = MessageManager.DesignErrorList
                ElseIf e.Tab Is m_ResultsTab.Tab Then
                End If

                ' Only a forward move, from a lower to a higher tab index, is checked. Moving
                ' back or staying on the same tab resets the grid and always goes through.
                If m_MainUltraTab.SelectedTab IsNot Nothing AndAlso m_MainUltraTab.SelectedTab.Index < e.Tab.Index Then
                    '' if go from the structure tab to loading tab
                    If m_MainUltraTab.SelectedTab Is m_StructuresTab.Tab Then
                        ' A "bar_dia" entry on a move from structure to design (index 2)
                        ' returns at once. The change goes ahead without any check, graph
                        ' switch or grid refresh.
                        For i As Integer = 0 To MessageManager.StructureErrorList.Count - 1
                            '' it is mean that the rib height is large and move to design tab, then do not validate in this case
                            If MessageManager.StructureErrorList(i).PropertyName = "bar_dia" AndAlso e.Tab.Index = 2 Then Return
                        Next

                        ' Rule used for every tab: an error always blocks the move. A warning
                        ' blocks the first attempt and sets IsSecondTime. The second attempt
                        ' clears that tab's list and lets the move through. So with a warning,
                        ' the first click on Loading stays on Structure and the second click
                        ' moves on.
                        If MessageManager.StructureErrorList.Count > 0 Then
                            hasError = MessageManager.hasError(MessageManager.StructureErrorList)
                            hasWarning = MessageManager.hasWarning(MessageManager.StructureErrorList)

                            If hasError = True Then
                                ' ActiveTab is set back to the current tab because e.Cancel
                                ' alone does not bring the user back to the inputs at fault.
                                Me.m_MainUltraTab.ActiveTab = Me.m_StructuresTab.Tab
                                e.Cancel = True
                                MessageManager.ErrorList = MessageManager.StructureErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning AndAlso MessageManager.IsSecondTime = False Then
                                Me.m_MainUltraTab.ActiveTab = Me.m_StructuresTab.Tab
                                e.Cancel = True
                                ' IsSecondTime is one flag shared by all tabs. A warning
                                ' passed once on one tab is therefore counted as the first
                                ' stop for whatever tab comes next.
                                MessageManager.IsSecondTime = True
                                MessageManager.ErrorList = MessageManager.StructureErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning And MessageManager.IsSecondTime = True Then
                                ' The cleared list stays empty until validation fills it
                                ' again.
                                MessageManager.StructureErrorList.Clear()
                                m_MessageControl.updateGrid()
                                MessageManager.IsSecondTime = False
                                ShowGraphics(e.Tab)
                            End If
                        Else
                            ShowGraphics(e.Tab)
                        End If
                    ElseIf m_MainUltraTab.SelectedTab Is m_LoadingTab.Tab Then
                        ' Same rule as the structure tab, applied to the loading list.
                        If MessageManager.LoadingErrorList.Count > 0 Then
                            hasError = MessageManager.hasError(MessageManager.LoadingErrorList)
                            hasWarning = MessageManager.hasWarning(MessageManager.LoadingErrorList)

                            If hasError = True Then
                                e.Cancel = True
                                Me.m_MainUltraTab.ActiveTab = Me.m_LoadingTab.Tab
                                MessageManager.ErrorList = MessageManager.LoadingErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning AndAlso MessageManager.IsSecondTime = False Then
                                e.Cancel = True
                                Me.m_MainUltraTab.ActiveTab = Me.m_LoadingTab.Tab
                                MessageManager.IsSecondTime = True
                                MessageManager.ErrorList = MessageManager.LoadingErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning And MessageManager.IsSecondTime = True Then
                                MessageManager.LoadingErrorList.Clear()
                                m_MessageControl.updateGrid()
                                MessageManager.IsSecondTime = False
                                ShowGraphics(e.Tab)
                            End If
                        Else
                            ShowGraphics(e.Tab)
                        End If
                    ElseIf m_MainUltraTab.SelectedTab Is m_DesignTab.Tab Then
                        ' Same rule again, applied to the design list.
                        If MessageManager.DesignErrorList.Count > 0 Then
                            hasError = MessageManager.hasError(MessageManager.DesignErrorList)
                            hasWarning = MessageManager.hasWarning(MessageManager.DesignErrorList)

                            If hasError = True Then
                                e.Cancel = True
                                Me.m_MainUltraTab.ActiveTab = Me.m_DesignTab.Tab
                                MessageManager.ErrorList = MessageManager.DesignErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning AndAlso MessageManager.IsSecondTime = False Then
                                e.Cancel = True
                                Me.m_MainUltraTab.ActiveTab = Me.m_DesignTab.Tab
                                MessageManager.IsSecondTime = True
                                MessageManager.ErrorList = MessageManager.DesignErrorList
                                m_MessageControl.updateGrid()
                            ElseIf hasWarning And MessageManager.IsSecondTime = True Then
                                MessageManager.DesignErrorList.Clear()
                                m_MessageControl.updateGrid()
                                MessageManager.IsSecondTime = False
                                ShowGraphics(e.Tab)
                            End If
                        Else
                            ShowGraphics(e.Tab)
                        End If
                    End If
                    ' The grid is refreshed after every checked forward move, including those
                    ' that were cancelled.
                    m_MessageControl.updateGrid()
                Else
                    ' The grid is reset on a backward move, so messages from a later tab are
                    ' not shown on an earlier one.
                    m_MessageControl.ResetGrid()
                    ShowGraphics(e.Tab)
                End If
            Else
                '' change graphs according to the present tab
                If e.Tab Is m_StructuresTab.Tab Then
                    ' When validation is skipped, the explorer groups still follow the target
                    ' tab.
                    ShowStructureAndDesignGraphs()
                ElseIf e.Tab Is m_LoadingTab.Tab Then

                    ShowLoadingGraph()
                ElseIf e.Tab Is m_DesignTab.Tab Then

                    ShowStructureAndDesignGraphs()
                ElseIf e.Tab Is m_ResultsTab.Tab Then

                    ShowResultsGraph()
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' it is called when the form is closed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '' Allow Form to Close only if Project has been Saved
        If (CloseProject() = True) Then
            '' form will be closed
        Else
            ' The window stays open whenever CloseProject returns False.
            e.Cancel = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, so the handlers below are
    ''' attached once.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        '' show the ui
        SplitContainer1.Visible = True
        ' The split container is made visible only here, after loading, and before the graphs
        ' are drawn.
        m_MessageControl.ShowLayout()

        '' add handler to update validate message for  controls  
        AddHandler m_DesignControl.ShowMessage, AddressOf m_infoControl.InitMessageLabel
        ' Validation messages from all three input controls go to the same info label.
        AddHandler m_StructureControl.showMessage, AddressOf m_infoControl.InitMessageLabel
        AddHandler m_LoadingControl.ShowMessage, AddressOf m_infoControl.InitMessageLabel

        '' add handler to relay out the chart when the value is changed
        AddHandler m_StructureControl.RepaintCrossSection, AddressOf m_CrossSectionGraph.showGraph
        ' Changes to structure inputs redraw both structure graphs. Changes to loading inputs
        ' redraw the loading graph.
        AddHandler m_StructureControl.RepaintGeneralArrangementGraph, AddressOf m_GeneralArrangementGraph.ShowGraph
        AddHandler m_LoadingControl.RepaintLoad, AddressOf m_LoadingGraph.showGraph

        ' Clicking either structure graph moves focus to the matching input in the structure
        ' control.
        AddHandler m_CrossSectionGraph.SetFocus, AddressOf m_StructureControl.SetFocus
        AddHandler m_GeneralArrangementGraph.SetFocus, AddressOf m_StructureControl.SetFocus

        '' show the graphs
        m_CrossSectionGraph.showGraph()

        ' The order matters. The registration message comes first and skips the update check.
        ' A locked copy hides the window and waits for enableForm. Only an unlocked,
        ' registered copy checks for updates here.
        If showUnRegMessage = True Then
            MessageBox.Show(MelneNiaResourcesManager.RegErrorMsg, "Registration Failure", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ElseIf isLocked Then
            '' application will be disabled because the spfram is locked
            ' system is locked.  go to registration form in lieu of showing the main window
            '' hide main form
            Me.Visible = False
        Else
            '' check the update if the spfram is not locked
            startUpdateProcess()
        End If
    End Sub

    ''' <summary>
    ''' enable the application
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub enableForm()

        '' enable the form
        Me.Visible = True
        ' This is raised by the registration dialog's IsValid event. It shows the hidden
        ' window, clears the lock and does the update check that Shown skipped.
        isLocked = False

        '' start to check update infomation
        startUpdateProcess()
    End Sub

#Region "Results"
    ''' <summary>
    ''' fill result in the results tab
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillResult()
        ' Initialising the results form before adding any values to it.
        m_ResultsControl.InitResult()

        '' display results
        ' Construction stage.
        m_constructionStageTxt.Text = Math.Round(ProjectManager.ConstructionUnityFactor, 2)
        ' Normal stage.
        m_normalStageTxt.Text = Math.Round(ProjectManager.NormalUnityFactor, 2)
        '' stage FI
        m_FireStagetxt.Text = Math.Round(ProjectManager.FireUnityFactor, 2)
        ' Serviceability Stage.
        m_ServiceabilityStageTxt.Text = Math.Round(ProjectManager.ServiceabilityUnityFactor, 2)
        'display max utilisation factor
        m_maxUnityFactorTxt.Text = Math.Round(ProjectManager.MaxUnityFactor, 2)

        '' make red content when the value is greater than 1
        If ProjectManager.ConstructionUnityFactor > 1 Then
            ' The colour test uses the unrounded value. For example, 1.004 is shown as "1" but
            ' in red, while exactly 1.0 stays black. Math.Round rounds halves to even, so
            ' 0.125 is shown as 0.12.
            m_constructionStageTxt.Appearance.ForeColor = Color.Red
        Else
            m_constructionStageTxt.Appearance.ForeColor = Color.Black
        End If

        '' make red content when the value is greater than 1
        If ProjectManager.NormalUnityFactor > 1 Then
            m_normalStageTxt.Appearance.ForeColor = Color.Red
        Else
            m_normalStageTxt.Appearance.ForeColor = Color.Black
        End If

        '' make red content when the value is greater than 1
        If ProjectManager.FireUnityFactor > 1 Then
            m_FireStagetxt.Appearance.ForeColor = Color.Red
        Else
            m_FireStagetxt.Appearance.ForeColor = Color.Black
        End If

        '' make red content when the value is greater than 1
        If ProjectManager.ServiceabilityUnityFactor > 1 Then
            m_ServiceabilityStageTxt.Appearance.ForeColor = Color.Red
        Else
            m_ServiceabilityStageTxt.Appearance.ForeColor = Color.Black
        End If

        '' make red content when the value is greater than 1
        If ProjectManager.MaxUnityFactor > 1 Then
            m_maxUnityFactorTxt.Appearance.ForeColor = Color.Red
        Else
            m_maxUnityFactorTxt.Appearance.ForeColor = Color.Black
        End If

        '' enable the results tab
        m_ResultsTab.Enabled = True

        ' The label for the first result line depends on the design code family.
        If ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
            m_ResultsControl.UltraLabel22.Text = "i. Construction deflection/Intermediate support interaction"
        Else
            m_ResultsControl.UltraLabel22.Text = "i. Deck deflection during construction"
        End If

        '' enable some function such as print, print preview  
        m_ToolbarsManager.Tools("PrintReport").SharedProps.Enabled = True
        ' Printing and preview become available only once results have been filled.
        m_ToolbarsManager.Tools("PrintPreview").SharedProps.Enabled = True
        m_ToolbarsManager.Tools("print_toolBtn").SharedProps.Enabled = True
        m_ToolbarsManager.Tools("printPreview_toolBtn").SharedProps.Enabled = True

    End Sub

    ''' <summary>
    ''' determine that the rib height is large and design method is constraint based
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetFireDesignMethodForShallowProfile()
        m_DesignControl.ResetFireDesignMethodForShallowProfile()
    End Sub

    ''' <summary>
    ''' clear result: such as the result in the result control or the information of the result result chart
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearResult()
        '' clear result
        m_ResultsControl.ClearResult()
        '' clear result of the analyse
        m_constructionStageTxt.Text = ""
        m_normalStageTxt.Text = ""
        m_ServiceabilityStageTxt.Text = ""
        m_FireStagetxt.Text = ""
        m_maxUnityFactorTxt.Text = ""
        ' Setting DoAnalyse to False makes SelectedTabChanging refuse the results tab until
        ' the next analysis. The log name below uses "hh", a 12-hour clock with one-second
        ' resolution, so morning and afternoon runs at the same clock time get the same name.
        ProjectManager.DoAnalyse = False

        '' update result contained in the result chart is cleared
        notShowMessageWhenLoad = False
        '' generate parent name for file log
        LogManager.FileName = System.DateTime.Now.ToString("ssmmhhddMMyyyy") + ".txt"
        ' If the results tab is the one showing, it and the print tools stay enabled even
        ' though the figures have been cleared.
        If Not m_MainUltraTab.SelectedTab Is m_ResultsTab.Tab Then

            '' disable the result tab because the project have not been calculated
            m_MainUltraTab.Tabs(3).Enabled = False
            '' disable some function such as print print preview and maybe orther
            m_ToolbarsManager.Tools("PrintReport").SharedProps.Enabled = False
            m_ToolbarsManager.Tools("PrintPreview").SharedProps.Enabled = False
            m_ToolbarsManager.Tools("print_toolBtn").SharedProps.Enabled = False
            m_ToolbarsManager.Tools("printPreview_toolBtn").SharedProps.Enabled = False
        End If
    End Sub
#End Region

#Region "Show graphs"

    ''' <summary>
    ''' show the groups of the structure and design tabs
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowStructureAndDesignGraphs()

        ' The "ew" and "info" groups are shown on every tab except results.
        m_LeftExplorerBar.Groups("slab").Visible = True
        m_LeftExplorerBar.Groups("general").Visible = True
        m_LeftExplorerBar.Groups("load").Visible = False
        m_LeftExplorerBar.Groups("results").Visible = False
        m_LeftExplorerBar.Groups("ew").Visible = True
        m_LeftExplorerBar.Groups("info").Visible = True

    End Sub

    ''' <summary>
    ''' application will show load graph on the result chart
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowLoadingGraph()

        ' The loading graph is redrawn every time the loading groups are shown, so it reflects
        ' the latest inputs.
        m_LoadingGraph.showGraph()
        m_LeftExplorerBar.Groups("slab").Visible = False
        m_LeftExplorerBar.Groups("general").Visible = False
        m_LeftExplorerBar.Groups("load").Visible = True
        m_LeftExplorerBar.Groups("results").Visible = False
        m_LeftExplorerBar.Groups("ew").Visible = True
        m_LeftExplorerBar.Groups("info").Visible = True

    End Sub

    ''' <summary>
    ''' application will shown the results graph on the result chart
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowResultsGraph()
        m_LeftExplorerBar.Groups("slab").Visible = False
        m_LeftExplorerBar.Groups("general").Visible = False
        m_LeftExplorerBar.Groups("load").Visible = False
        m_LeftExplorerBar.Groups("results").Visible = True
        m_LeftExplorerBar.Groups("ew").Visible = False
        m_LeftExplorerBar.Groups("info").Visible = False
    End Sub

    ''' <summary>
    ''' show the results graph
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowOutputGraphs()
        m_ResultsGraphs.showGraph()

    End Sub
#End Region

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '' it is mean that the spfram have been locked
        If ProjectManager._rpu.IsSoftwareUnlocked() = False Then

            '' get the email from the registry
            Dim em As String = ProjectManager._rpu.GetRegistrationEmail()

            ' "And" evaluates both sides, so RegisterSoftware is called even when the stored
            ' email is blank. A return value of 2 sets showUnRegMessage and unlocks the
            ' software.
            If em.Trim() <> "" And ProjectManager._rpu.RegisterSoftware(em, False) = 2 Then
                showUnRegMessage = True
                ' ok to use software
                isLocked = False

            Else

                ' All three dialogs must derive from PackageRegistrationDialog. Otherwise the
                ' DirectCast below throws.
                Dim regForm As Form

                If MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.SurceFloor Then

                    regForm = New PackageRegistrationDialog_ST()
                ElseIf MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.RoofLink Then
                    regForm = New PackageRegistrationDialog_RLD()
                Else
                    regForm = New PackageRegistrationDialog_MelneNia()

                End If

                ' close main form when registration form close
                AddHandler regForm.FormClosed, AddressOf closeFrom

                ' enable the software if the package is registered
                AddHandler DirectCast(regForm, PackageRegistrationDialog).IsValid, AddressOf enableForm

                '' show
                regForm.Show()
            End If
        Else
            '' enable the spfram
            isLocked = False
        End If

        ' The UpdateSlabAlpha delegate is set whether the software is locked or not.
        ProjectManager.UpdateSlabAlpha = AddressOf UpdateSlabAlpha
    End Sub


    ''' <summary>
    ''' start to check update information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub startUpdateProcess()
        Try

            ' Any exception from the session or the update check is reported as a missing
            ' internet connection, and the application keeps running.
            ProjectManager._rpu.OpenNewSession()
            ProjectManager.checkForUpdate()
        Catch ex As Exception
            Dim mm As String = "An internet connection cannot be established.  This software uses the internet to confirm that your version is the latest version available.  In order to ensure the safety of the software it is recommended that you work online whenever possible."
            MessageBox.Show(Me, mm, "Software Update Check", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
