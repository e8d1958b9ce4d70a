' Builds the main form's toolbar at run time and routes toolbar clicks, tool hover messages and
' report requests to project, analysis and report code. LoadCustomizedToolBars creates one state
' button per design code, plus one locale popup per code holding that code's locale buttons. It
' keys every tool by a string built from the code and locale names. toolbarsManager_ToolClick
' matches a clicked key first against fixed keys and then against those built keys. On a code or
' locale match it asks for confirmation, updates the shared ProjectManager state and clears the
' results. PopulateReportData reruns the analysis and fills the report data that the report branch
' of the click handler previews or prints.
Imports System.Drawing.Printing

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.Misc
Imports ComSlabController
Imports ComSlabRes

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''LoadCustomizedToolBars
    ''The method that is called to load the code specific toolbars and also design codes.
    Private Sub LoadCustomizedToolBars()

        ' BeginInit and EndInit wrap every tool addition so the manager takes the whole set of new
        ' tools in one batch.
        m_ToolbarsManager.BeginInit()


        'Create the popup menu tool that will hold the sub menu items
        Dim designCode_Popup As PopupMenuTool = _
            New PopupMenuTool("designCode_Popup")

        'Set the style to be shown as a toolBar button
        designCode_Popup.DropDownArrowStyle = DropDownArrowStyle.None

        'SetProperties
        designCode_Popup.SharedProps.Caption = "Design Code"
        ' On toolbars only the globe-style image shows, while menus keep the caption set just
        ' above.
        designCode_Popup.SharedProps.DisplayStyle = ToolDisplayStyle.ImageOnlyOnToolbars
        designCode_Popup.SharedProps.ToolTipText = "Design Code"
        designCode_Popup.SharedProps.AppearancesSmall.Appearance.Image = My.Resources.BrimelixResources.Codes

        'Add the tools to the toolbarsManager's Tools collection.
        m_ToolbarsManager.Tools.Add(designCode_Popup)

        'Add the tool to the Menus toolbar.
        m_ToolbarsManager.Toolbars(1).Tools.Add(designCode_Popup)

        'Create the design code selector tools
        For ii As Integer = 0 To ProjectManager.DesignCodeList.Count - 1

            ' Each key is the code name plus a suffix, so a code named BS5950 gets the key
            ' BS5950_toolBtn. The click handler rebuilds the same key to recognise it, so both
            ' places must keep the same format.
            Dim toolKey As String = ProjectManager.DesignCodeList(ii) & "_toolBtn"

            ' Two tools are made with one key. The second goes into the manager's Tools collection
            ' as the registered tool, and the first goes into the popup, where the shared key
            ' links it to that registered tool.
            Dim toolState As StateButtonTool = _
                New StateButtonTool(toolKey, "")

            toolState.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark

            Dim toolState2 As StateButtonTool = _
                New StateButtonTool(toolKey, "")

            toolState2.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark

            'Set the tool's properties.
            toolState.SharedProps.Caption = ProjectManager.DesignCodeList(ii)
            ' The caption is set to the exact code name because the click handler later reads it
            ' back as the code to switch to.
            toolState2.SharedProps.Caption = ProjectManager.DesignCodeList(ii)

            'Add the design code tool to the ToolBarsManger.Tools collection
            m_ToolbarsManager.Tools.Add(toolState2)

            'Make the design code tool a member of the PopupMenu's Tools collection
            designCode_Popup.Tools.Add(toolState)

        Next


        'Add locale Popups to the tool bar and the locale selector tools to the
        'popups
        For iiCode As Integer = 0 To ProjectManager.DesignCodeList.Count - 1

            ' Each code gets its own locale popup, keyed for example BS5950_PopUp, so that only
            ' the popup of the active code needs to be shown.
            Dim progKey As String = ProjectManager.DesignCodeList(iiCode) & "_PopUp"

            'Create the popup menu tool that will hold the sub menu items
            Dim progColorsMenu As PopupMenuTool = _
                New PopupMenuTool(progKey)

            'Set the style to be shown as a toolBar button
            progColorsMenu.DropDownArrowStyle = DropDownArrowStyle.None

            'SetProperties
            progColorsMenu.SharedProps.Caption = ProjectManager.DesignCodeList(iiCode) & " Locale"
            progColorsMenu.SharedProps.DisplayStyle = ToolDisplayStyle.ImageOnlyOnToolbars
            progColorsMenu.SharedProps.ToolTipText = ProjectManager.DesignCodeList(iiCode) & " Locale"
            progColorsMenu.SharedProps.AppearancesSmall.Appearance.Image = My.Resources.BrimelixResources.Globe

            'Add the tools to the toolbarsManager's Tools collection.
            m_ToolbarsManager.Tools.Add(progColorsMenu)

            'Add the tool to the Menus toolbar.
            m_ToolbarsManager.Toolbars(1).Tools.Add(progColorsMenu)

            ' Only the popup whose code name equals the current design code is visible, so the
            ' toolbar shows one locale menu at a time.
            If ProjectManager.DesignCodeList(iiCode) = ProjectManager.CurrentDesignCode.Name Then
                progColorsMenu.SharedProps.Visible = True
            Else
                progColorsMenu.SharedProps.Visible = False
            End If

            'Create the locale selector tools
            For iiLocale As Integer = 0 To ProjectManager.Defaults.DesignCodesList(iiCode).LocalesList.Count - 1

                Dim designCode As DesignCode = ProjectManager.Defaults.DesignCodesList(iiCode)

                ' Locale keys join the code and locale names. A locale named X under Eurocode
                ' becomes Eurocode_X_toolBtn, so the same locale name under two codes still gets
                ' distinct keys.
                Dim toolKey As String = ProjectManager.DesignCodeList(iiCode) & "_" & _
                                        designCode.LocalesList(iiLocale).Name & "_toolBtn"

                Dim toolState As StateButtonTool = _
                               New StateButtonTool(toolKey, "")

                toolState.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark

                Dim toolState2 As StateButtonTool = _
                                New StateButtonTool(toolKey, "")

                toolState2.MenuDisplayStyle = StateButtonMenuDisplayStyle.DisplayCheckmark

                'Set the tool's properties.
                toolState.SharedProps.Caption = designCode.LocalesList(iiLocale).Name
                ' As with code buttons, the caption is the bare locale name, which the click and
                ' activate handlers compare against the current code's locale names.
                toolState2.SharedProps.Caption = designCode.LocalesList(iiLocale).Name

                'Add the locale tool to the ToolBarsManger.Tools collection
                m_ToolbarsManager.Tools.Add(toolState2)

                'Make the locale tool a member of the PopupMenu's Tools collection
                progColorsMenu.Tools.Add(toolState)

            Next

        Next

        ' The help and analysis buttons reuse the keys that the click handler sends to the help
        ' file and to the analysis branch.
        Dim helpBtn As ButtonTool = _
            New ButtonTool("help_sToolBtn")

        Dim designBtn As ButtonTool = _
            New ButtonTool("analyse_sToolBtn")

        designBtn.SharedProps.AppearancesSmall.Appearance.Image = My.Resources.BrimelixResources.analyse
        designBtn.SharedPropsInternal.Caption = "Analysis"
        designBtn.SharedPropsInternal.ToolTipText = "Analysis"

        helpBtn.SharedProps.AppearancesSmall.Appearance.Image = My.Resources.BrimelixResources.HelpCenter
        helpBtn.SharedPropsInternal.Caption = "Help"
        helpBtn.SharedPropsInternal.ToolTipText = "Help"

        m_ToolbarsManager.Tools.Add(helpBtn)
        m_ToolbarsManager.Tools.Add(designBtn)

        'Add the tool to the Menus toolbar.
        m_ToolbarsManager.Toolbars(1).Tools.Add(designBtn)
        ' Analysis is added before Help, which sets their left-to-right order on the toolbar.
        m_ToolbarsManager.Toolbars(1).Tools.Add(helpBtn)

        ' The About tool is looked up by key, not created, so a tool keyed AboutComdeck must
        ' already exist in the manager before this runs.
        Dim aboutComdeck As ButtonTool = _
            CType(m_ToolbarsManager.Tools("AboutComdeck"), ButtonTool)

        aboutComdeck.SharedPropsInternal.Caption = String.Format("About {0}", MelneNiaResourcesManager.MainInterfaceTitle)

        'Finish initializing the m_ToolbarsManager.        
        m_ToolbarsManager.EndInit()

    End Sub

    'Process a tool click. Show the appropriate views
    'if it is a floorType button
    Private Sub toolbarsManager_ToolClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs)

        ' Menu items and toolbar buttons for the same action carry different keys, so each branch
        ' accepts both forms.
        If e.Tool.Key = "Save" Or e.Tool.Key = "save_toolBtn" Then

            saveProject()

        ElseIf e.Tool.Key = "SaveAs" Then

            saveAsProject()

        ElseIf e.Tool.Key = "New" Or e.Tool.Key = "new_toolBtn" Then

            newProject()

        ElseIf e.Tool.Key = "Open" Or e.Tool.Key = "open_toolBtn" Then

            openProject()

        ElseIf e.Tool.Key = "Properties" Or e.Tool.Key = "property_toolBtn" Then

            showJobProperties()

        ElseIf e.Tool.Key = "Preferences" Then

            showPreferences()

        ElseIf e.Tool.Key = "Exit" Then

            Close()

        ElseIf e.Tool.Key = "SteelbizHelp" Then

            Dim helpUrl As String = "www.steelbiz.org"
            ' Process.Start hands the string to the shell, which opens it with the default handler
            ' for web addresses.
            Process.Start(helpUrl)

        ElseIf e.Tool.Key = "TechnicalHelp" OrElse e.Tool.Key = "help_sToolBtn" Then

            ' The help file path is also opened through the shell, so the viewer is whatever
            ' program is associated with that file type.
            Process.Start(MelneNiaResourcesManager.MelneNia9_HelpFile)

        ElseIf e.Tool.Key = "AboutComdeck" Then

            Dim AboutFrm As New AboutMelneNiaForm

            AboutFrm.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' explicitly.
            AboutFrm.Dispose()

        ElseIf e.Tool.Key = "SummaryPreview" Or e.Tool.Key = "FullPreview" Or e.Tool.Key = "SummaryPrint" Or e.Tool.Key = "FullPrint" Then    'Report Generation
            ' All four preview and print keys share one data-building step, and only the output
            ' type and the print or preview choice differ.
            Dim repData As New MelneniaReportData
            If PopulateReportData(repData) = False Then
                ' The failure text is picked by the current code name, and the handler returns
                ' without opening a report.
                If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                    MessageBox.Show("BS5950 - report generation failed", "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                    MessageBox.Show("Eurocodes - report generation failed", "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                    MessageBox.Show("ASNZS - report generation failed", "Data Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' The summary or full choice is stored in the shared ReportCommonData field before the
            ' preview object is created.
            If e.Tool.Key = "SummaryPreview" Or e.Tool.Key = "SummaryPrint" Then
                ReportCommonData.m_OutReportType = ReportCommonData.OutType.SummaryOutput
            Else
                ReportCommonData.m_OutReportType = ReportCommonData.OutType.FullOutput
            End If

            Dim Rep As New ReportPreview(repData)
            ' Preview keys show the report modally and then dispose it, while print keys send it
            ' straight to the printer without a dialog.
            If e.Tool.Key = "SummaryPreview" Or e.Tool.Key = "FullPreview" Then
                Rep.ShowDialog()
                Rep.Dispose()
            Else
                Rep.PrintDirect()
            End If
        ElseIf e.Tool.Key = "Analyse" OrElse e.Tool.Key = "analyse_sToolBtn" Then

            ' Focus is moved to the message control first, and its grid is refreshed on both the
            ' can-analyse and the cannot-analyse paths.
            m_MessageControl.Focus()

            If ProjectManager.CanAnalyze Then
                ' The wait cursor covers the log check and the analysis and is reset to the
                ' default cursor afterwards.
                Me.Cursor = Cursors.WaitCursor
                'Design button
                m_MessageControl.updateGrid()
                If ComSlabController.LogManager.CheckLogFile() Then
                    ' Results are filled and graphs drawn only when the log file check passes and
                    ' Analyze returns True. Otherwise the earlier results stay as they were.
                    If PRISAVIAManager.Analyze() Then
                        ProjectManager.DoAnalyse = True
                        FillResult()
                        notShowMessageWhenLoad = True
                        ShowOutputGraphs()
                    End If
                End If
                Me.Cursor = Cursors.Default
            Else
                m_MessageControl.updateGrid()
            End If
        Else
            ' Toolbar events are switched off so that the code or locale switch and the menu
            ' refresh below do not raise further toolbar events while they run.
            m_ToolbarsManager.EventManager.AllEventsEnabled = False

            ' Any key not handled above is tested against every design code key, built the same
            ' way as in LoadCustomizedToolBars.
            For ii As Integer = 0 To ProjectManager.DesignCodeList.Count - 1
                Dim codeToolKey As String = ProjectManager.DesignCodeList(ii) & "_toolBtn"


                If e.Tool.Key = codeToolKey Then
                    Dim proceed As Boolean = ShowCodeConfirmationMessage()
                    If proceed Then

                        ' The button caption holds the code name, so it is stored in the job
                        ' properties and then used to fetch the matching DesignCode from Defaults.
                        ProjectManager.Project.Job_Props.curProject_iCode = e.Tool.SharedProps.Caption

                        ProjectManager.CurrentDesignCode = ProjectManager.Defaults.GetDesignCode(ProjectManager.Project.Job_Props.curProject_iCode)
                        m_StructureControl.InitializeUI()
                        ' After the structure UI is rebuilt for the new code, the first bar
                        ' diameter entry is selected.
                        m_StructureControl.barDiaCbx.SelectedIndex = 0

                        ' When the current locale is Rest Of The World, the job moves to the new
                        ' code's default locale. Otherwise the locale with the same name is looked
                        ' up in the new code.
                        If ProjectManager.CurrentLocal.Name <> "New Zealand" AndAlso ProjectManager.CurrentLocal.Name = "Rest Of The World" Then

                            ProjectManager.Project.Job_Props.iLocale = ProjectManager.CurrentDesignCode.DefaultLocale
                            ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.CurrentDesignCode.DefaultLocale)
                            ProjectManager.CurrentCodeChanged()

                        Else

                            ProjectManager.Project.Job_Props.iLocale = ProjectManager.CurrentLocal.Name

                            ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.CurrentLocal.Name)
                            ProjectManager.CurrentCodeChanged()
                        End If

                        ' Old results no longer match the new code, so tab 3 is disabled, the
                        ' first tab is selected and every stage result box is cleared.
                        m_MainUltraTab.Tabs(3).Enabled = False
                        m_MainUltraTab.Tabs(0).Selected = True

                        Me.m_constructionStageTxt.Text = ""
                        Me.m_normalStageTxt.Text = ""
                        Me.m_FireStagetxt.Text = ""
                        Me.m_ServiceabilityStageTxt.Text = ""
                        Me.m_maxUnityFactorTxt.Text = ""
                    End If
                    ' updateMenu runs whether the user confirmed or cancelled. The handler then
                    ' returns straight away, so the locale loop below is never reached for a code
                    ' key.
                    updateMenu()
                    Exit Sub
                End If

            Next


            ' Only the current code's locales are tried, and their keys are built with the current
            ' code name, so buttons in hidden popups of other codes never match here.
            For ii As Integer = 0 To ProjectManager.CurrentDesignCode.LocalesList.Count - 1
                Dim locale As String = ProjectManager.CurrentDesignCode.LocalesList(ii).Name
                Dim toolKey As String = ProjectManager.CurrentDesignCode.Name & "_" & _
                                        locale & "_toolBtn"
                Dim colorTool As StateButtonTool = _
                        CType(m_ToolbarsManager.Tools(toolKey), StateButtonTool)

                If e.Tool.Key = toolKey Then
                    Dim proceed As Boolean = ShowLocaleConfirmationMessage()
                    If proceed Then

                        ' The caption, which is the locale name, becomes the job locale and is
                        ' resolved to a locale object of the current code.
                        ProjectManager.Project.Job_Props.iLocale = e.Tool.SharedProps.Caption
                        ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.Project.Job_Props.iLocale)
                        ProjectManager.CurrentCodeChanged()
                        ' The code-changed and then locale-changed notifications are raised before
                        ' the cross-section graph is redrawn for the new locale.
                        ProjectManager.CurrentLocaleChanged()
                        m_CrossSectionGraph.showGraph()
                        m_MainUltraTab.Tabs(3).Enabled = False
                        m_MainUltraTab.Tabs(0).Selected = True

                        Me.m_constructionStageTxt.Text = ""
                        Me.m_normalStageTxt.Text = ""
                        Me.m_FireStagetxt.Text = ""
                        Me.m_ServiceabilityStageTxt.Text = ""
                        Me.m_maxUnityFactorTxt.Text = ""

                    End If
                    updateMenu()
                End If
            Next


            m_ToolbarsManager.EventManager.AllEventsEnabled = True

        End If

    End Sub

    ''Set the status message.
    Private Sub toolbarsManager_AfterToolActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolEventArgs)
        ' The text uses HTML-style markup for whatever the ShowMessage listener uses to display
        ' it.
        Dim msg As String = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Standard design:</span><br/>"
        ' This first message is raised for every tool that activates and names its caption as the
        ' design standard.
        msg = msg & String.Format("Design will be carried out in accordance with {0}.", e.Tool.SharedProps.Caption)
        RaiseEvent ShowMessage(msg)

        For ii As Integer = 0 To ProjectManager.CurrentDesignCode.LocalesList.Count - 1

            ' If the caption equals a locale name of the current code, a second message follows,
            ' describing that locale by its numeric Value.
            If e.Tool.SharedProps.Caption = ProjectManager.CurrentDesignCode.LocalesList(ii).Name Then

                msg = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Locale:</span><br/>"

                ' The AS/NZS 2327 and BS5950 codes map Values 1 to 3 to the same three texts, and
                ' Eurocode adds Values 4 and 5. Any other Value leaves only the Locale heading.
                If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then

                    If ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 1 Then
                        msg = msg & "Profile range available in the UK only."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 2 Then
                        msg = msg & "Profile range available in New Zealand only."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 3 Then
                        msg = msg & "Profile range applicable to regions excluding UK and New Zealand."
                    End If

                ElseIf ProjectManager.CurrentDesignCode.Name = "BS5950" Then

                    If ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 1 Then
                        msg = msg & "Profile range available in the UK only."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 2 Then
                        msg = msg & "Profile range available in New Zealand only."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 3 Then
                        msg = msg & "Profile range applicable to regions excluding UK and New Zealand."
                    End If

                ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                    If ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 1 Then
                        msg = msg & "Profile range available in the UK only, design to UK National Annexes."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 2 Then
                        msg = msg & "Profile range available in New Zealand only, design to UK National Annexes."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 3 Then
                        msg = msg & "Profile range applicable to regions excluding UK and New Zealand, design to UK National Annexes."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 4 Then
                        msg = msg & "Profile range available in Ireland, design carried out to Ireland()'s National Annexes."
                    ElseIf ProjectManager.CurrentDesignCode.LocalesList(ii).Value = 5 Then
                        msg = msg & "Profile range available in the Netherlands, design carried out to Netherlands’ National Annexes."
                    End If
                End If

                ' This is raised once per matching locale, after the generic message raised above.
                RaiseEvent ShowMessage(msg)
            End If

        Next
    End Sub

    ''Set the status message back to spaces.
    Private Sub toolbarsManager_AfterToolDeactivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolEventArgs)
        Dim msg As String = ""
        ' An empty message clears the displayed text when the pointer leaves a tool.
        RaiseEvent ShowMessage(msg)
    End Sub

    ''' <summary>
    ''' Asks before a design code switch. Only Cancel stops it, and closing the box without choosing
    ''' also returns Cancel.
    ''' </summary>
    Private Function ShowCodeConfirmationMessage() As Boolean
        Dim shouldProceed As Boolean = True

        Dim response As DialogResult = MessageBox.Show("Changing the current Code will reset the code and locale specific inputs, " & _
                                                        "do you want to proceed?", "Warning", MessageBoxButtons.OKCancel)

        If response = DialogResult.Cancel Then
            shouldProceed = False
        End If

        Return shouldProceed

    End Function

    ''' <summary>
    ''' Same pattern as the code confirmation, but for locale switches, which reset only
    ''' locale-specific inputs.
    ''' </summary>
    Private Function ShowLocaleConfirmationMessage() As Boolean
        Dim shouldProceed As Boolean = True

        Dim response As DialogResult = MessageBox.Show("Changing the current Locale will reset the locale specific inputs, " & _
                                                        "do you want to proceed?", "Warning", MessageBoxButtons.OKCancel)

        If response = DialogResult.Cancel Then
            shouldProceed = False
        End If

        Return shouldProceed

    End Function

    ''PopulateReportData
    'Populate the report name and data
    Private Function PopulateReportData(ByRef repData As MelneniaReportData) As Boolean

        Dim flag As Boolean = False

        ' Any code name other than BS5950 or AS/NZS 2327 falls through to the European setting.
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            repData.design_code = PRISAVIA.modGLB.design_code.dcSCI
        ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            repData.design_code = PRISAVIA.modGLB.design_code.dcNewZealand
        Else
            repData.design_code = PRISAVIA.modGLB.design_code.dcEUR
        End If


        repData.curVersion_index = PRISAVIA.modGLB.curVersion_index.cvUpdate

        ' The deck label joins deck name, thickness and Py with slashes, for example Name/1.0/Py.
        repData.deckDetails.Name = ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name & "/" & _
       ProjectManager.Project.ComdeckStructure.Sheeting.Thickness.ToString & "/" & _
       ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Py

        repData.BendingMeth = m_DesignControl.fireDesignMethodCb.Value
        repData.fibre_details.fibreMesh = 0.9

        ' Int32.Parse throws if the fibre dosage box does not hold integer text, and that
        ' exception leaves this method before any report is built.
        repData.fibre_details.novoMesh = Int32.Parse(m_StructureControl.fiberDosageCbx.Value)

        repData.JobNo = ProjectManager.Project.Job_Props.Number
        repData.client = ProjectManager.Project.Job_Props.Client_Name
        ' The client name is copied into two fields of the report data.
        repData.clientName = ProjectManager.Project.Job_Props.Client_Name

        repData.company = ProjectManager.Project.Job_Props.Company_Name
        repData.DeckRef = ProjectManager.CurrentProfile.deck_name
        repData.floorType = ReportCommonData.floor_type.ftRaised
        repData.FilePath = ProjectManager.ProjectFilePath
        repData.FileName = ProjectManager.ProjectName

        repData.Engr = ProjectManager.Project.Job_Props.Calcs_by

        repData.curProject = PRISAVIA.modGLB.curProject

        repData.PrRef = ProjectManager.Project.Job_Props.Reference

        Dim bResult As Boolean = False
        ' The analysis is run again here, so every preview or print recomputes the results from
        ' the current inputs.
        bResult = ComSlabController.PRISAVIAManager.Analyze
        ' Analyze makes a new engine object, so the report reads the one it has just filled.
        repData.PRISAVIA = PRISAVIAManager.PrisaviaProject
        ' Results and graphs on the form are refreshed only when the analysis succeeds, but the
        ' engine object is attached to the report either way.
        If bResult = True Then
            ProjectManager.DoAnalyse = True
            FillResult()
            ShowOutputGraphs()
        End If


        ' The second print check runs only when the first passes, so False from either one makes
        ' the method return False.
        flag = repData.PRISAVIA.printCS
        If flag = False Then
            Return flag
        End If

        flag = repData.PRISAVIA.printNS

        Return flag
    End Function

End Class
