' Populates the structure-input combo boxes of this user control from locale, design-code and
' default lists, then loads the current project's structure values into them. LoadData drives the
' sequence. It detaches every change handler, captures the project's structure object in
' structureData, binds the lists in InitializeUI, fills the controls, and only then reattaches the
' handlers, so programmatic value changes do not trigger the change logic. InitializeUI reads
' structureData, so that field must be set before it runs. The deck name and the design code
' decide which lists are bound and which controls are shown or enabled.
Imports Infragistics.Win.UltraWinEditors
Imports ComSlabController
Imports Infragistics.Win
Imports ComSlabRes

Partial Public Class StructureControl
    Inherits UserControl

#Region "Variables"

    Dim NZSheetingThicknessBuffer As String = String.Empty
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Only builds the designer controls; lists and values are bound later through LoadData.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Must list exactly the same event/handler pairs as AddHandlers. A pair missing here would be
    ''' attached a second time by the next LoadData and then fire twice per change.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler sheetingProfileCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        RemoveHandler sheetingThkCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        RemoveHandler sheetingYieldCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        RemoveHandler spanProppingCbx.SelectionChanged, AddressOf span_ComBox_Selection_Changed
        RemoveHandler spanTypeCbx.SelectionChanged, AddressOf span_ComBox_Selection_Changed
        RemoveHandler concreteSpanTypeCbx.SelectionChanged, AddressOf concreteSpanType_ComBox_Selection_Changed
        RemoveHandler concreteGradeCbx.SelectionChanged, AddressOf concrete_ComBox_Selection_Changed
        RemoveHandler concreteTypeCbx.SelectionChanged, AddressOf concrete_ComBox_Selection_Changed
        RemoveHandler meshTypeCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        RemoveHandler meshLayerCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        RemoveHandler fiberDosageCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        RemoveHandler meshOrFiberCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        RemoveHandler studsAccountCbx.SelectionChanged, AddressOf studs_ComBox_Selection_Changed
        RemoveHandler studsDiaCbx.SelectionChanged, AddressOf studs_ComBox_Selection_Changed
        RemoveHandler barDiaCbx.SelectionChanged, AddressOf bar_ComBox_Selection_Changed

        RemoveHandler spanSupportWidthTxt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        RemoveHandler spanPropWidthTxt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        RemoveHandler spanLength2txt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        RemoveHandler spanLength1Txt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        RemoveHandler StudNoPerRibTxt.ValueChanged, AddressOf StudNoPerRibTxt_ValueChanged
        RemoveHandler concreteWetDensitytxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        RemoveHandler concreteSlabDepthTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        RemoveHandler concreteModularRatioTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        RemoveHandler concreteDryDensityTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        RemoveHandler meshYieldTxt.ValueChanged, AddressOf meshYieldTxt_ValueChanged
        RemoveHandler meshCoverTxt.ValueChanged, AddressOf meshYieldTxt_ValueChanged
        RemoveHandler barYieldTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        RemoveHandler barAxisDistTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        RemoveHandler concreteWetDensitytxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        RemoveHandler concreteModularRatioTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        RemoveHandler concreteDryDensityTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        RemoveHandler concreteModularRatioTxt.ValueChanged, AddressOf concreteModularRatioTxt_ValueChanged
        RemoveHandler txtConcreteShortModularRatio.ValueChanged, AddressOf txtConcreteShortModularRatio_ValueChanged
    End Sub

    ''' <summary>
    ''' Several text boxes feed more than one handler. For example, concreteModularRatioTxt drives
    ''' three, which run in the order they are added here. Calling this twice without RemoveHandlers
    ''' in between duplicates every subscription.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler sheetingProfileCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        AddHandler sheetingThkCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        AddHandler sheetingYieldCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
        AddHandler spanProppingCbx.SelectionChanged, AddressOf span_ComBox_Selection_Changed
        AddHandler spanTypeCbx.SelectionChanged, AddressOf span_ComBox_Selection_Changed
        AddHandler concreteSpanTypeCbx.SelectionChanged, AddressOf concreteSpanType_ComBox_Selection_Changed
        AddHandler concreteGradeCbx.SelectionChanged, AddressOf concrete_ComBox_Selection_Changed
        AddHandler concreteTypeCbx.SelectionChanged, AddressOf concrete_ComBox_Selection_Changed
        AddHandler meshTypeCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        AddHandler meshLayerCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        AddHandler fiberDosageCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        AddHandler meshOrFiberCbx.SelectionChanged, AddressOf meshOrFiber_ComBox_Selection_Changed
        AddHandler studsAccountCbx.SelectionChanged, AddressOf studs_ComBox_Selection_Changed
        AddHandler studsDiaCbx.SelectionChanged, AddressOf studs_ComBox_Selection_Changed
        AddHandler barDiaCbx.SelectionChanged, AddressOf bar_ComBox_Selection_Changed

        AddHandler spanSupportWidthTxt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        AddHandler spanPropWidthTxt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        AddHandler spanLength2txt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        AddHandler spanLength1Txt.ValueChanged, AddressOf spanLength1Txt_ValueChanged
        AddHandler StudNoPerRibTxt.ValueChanged, AddressOf StudNoPerRibTxt_ValueChanged
        AddHandler concreteWetDensitytxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        AddHandler concreteSlabDepthTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        AddHandler concreteModularRatioTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        AddHandler concreteDryDensityTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged
        AddHandler meshYieldTxt.ValueChanged, AddressOf meshYieldTxt_ValueChanged
        AddHandler meshCoverTxt.ValueChanged, AddressOf meshYieldTxt_ValueChanged
        AddHandler barYieldTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        AddHandler barAxisDistTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        AddHandler concreteWetDensitytxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        AddHandler concreteModularRatioTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        AddHandler concreteDryDensityTxt.ValueChanged, AddressOf barYieldTxt_ValueChanged
        AddHandler concreteModularRatioTxt.ValueChanged, AddressOf concreteModularRatioTxt_ValueChanged


        AddHandler txtConcreteShortModularRatio.ValueChanged, AddressOf txtConcreteShortModularRatio_ValueChanged
    End Sub

    Public Sub InitializeUI()
        ' Name serves as both display and value, so loadSheetingData can select the profile by
        ' assigning the stored deck name string.
        sheetingProfileCbx.DataSource = ProjectManager.CurrentLocal.ProfileList
        sheetingProfileCbx.DisplayMember = "Name"
        sheetingProfileCbx.ValueMember = "Name"
        ' The thickness list comes from the profile's default grade, not from the stored yield
        ' grade, so it may not reflect the saved Deck_Py.
        sheetingThkCbx.DataSource = _
            ProjectManager.CurrentLocal.GetProfile(structureData.Sheeting.Deck_Name) _
            .GetGradeByName(ProjectManager.CurrentLocal.GetProfile(structureData.Sheeting.Deck_Name) _
                        .DefaultGrade).ThicknessList
        ' The yield combo lists every grade of the current deck profile.
        sheetingYieldCbx.DataSource = ProjectManager.CurrentLocal _
            .GetProfile(structureData.Sheeting.Deck_Name).GradeList

        'Sets span type default
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 210" Or _
            ProjectManager.Project.ComdeckStructure.Sheeting.Deck_Name = "MelneNia 225" Then
            ' These two deck names use a separate span type list. The check reads
            ' ProjectManager.Project.ComdeckStructure, which is the same object LoadData has just
            ' assigned to structureData.
            spanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .SpanDefaults.ConTypeList
        Else
            spanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .SpanDefaults.TypeList
        End If

        spanTypeCbx.DisplayMember = "DisplayValue"
        spanTypeCbx.ValueMember = "Value"
        spanProppingCbx.DataSource = _
            ProjectManager.Defaults.GeneralDefault.SpanDefaults.NumOfPropsList
        spanProppingCbx.DisplayMember = "DisplayValue"
        spanProppingCbx.ValueMember = "Value"

        ' Concrete types are the default type list filtered by the current design code.
        Dim typeList = ProjectManager.CurrentDesignCode _
            .GetConcreteTypes(ProjectManager.Defaults.GeneralDefault _
                              .ConcreteDefaults.TypesList)
        concreteTypeCbx.DataSource = typeList
        concreteTypeCbx.DisplayMember = "DisplayValue"
        concreteTypeCbx.ValueMember = "Value"

        'If slabtype isn't supported by current designcode
        'make new project default
        Dim slabType = typeList.FirstOrDefault(Function(c) c.Value = structureData.Concrete.Slab_Type)
        ' If the stored slab type is not offered by this design code, the first type replaces it
        ' and is written back into the project data. This requires typeList to contain at least
        ' one entry.
        If slabType Is Nothing Then
            slabType = typeList(0)
            structureData.Concrete.Slab_Type = slabType.Value
        End If

        ' The grade list is looked up by the type's DisplayValue, not by its Value.
        concreteGradeCbx.DataSource = ProjectManager.CurrentDesignCode _
            .GetConcrete(slabType.DisplayValue) _
            .GradeList
        ' Concrete span type applies only to these two design codes; other codes hide and clear
        ' the combo in the Else branch.
        If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or
            ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            Me.concreteSpanTypeCbx.Visible = True
            Me.concreteSpanTypeLbl.Visible = True
            Me.concreteSpanTypeCbx.Enabled = True
            ' SpanType 1 gets the full concrete span type list; any other value gets the cut list.
            If ProjectManager.Project.ComdeckStructure.Span.SpanType = 1 Then
                concreteSpanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.ConcreteSpanTypeListFull
            Else
                concreteSpanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.ConcreteSpanTypeListCut
            End If
            concreteSpanTypeCbx.DisplayMember = "DisplayValue"
            concreteSpanTypeCbx.ValueMember = "Value"
            concreteSpanTypeCbx.DataBind()
            ' With two items the stored value is treated as 1-based. For example, a stored 2
            ' selects index 1. With any other item count it is used as the index directly.
            If concreteSpanTypeCbx.Items.Count = 2 Then
                concreteSpanTypeCbx.SelectedIndex = ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType - 1
            Else
                concreteSpanTypeCbx.SelectedIndex = ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType
            End If
            ' Falls back to the first entry when no item ended up selected. For example, a stored
            ' 0 with the two-item list gives index 0 - 1 = -1, which is reset to 0.
            If concreteSpanTypeCbx.SelectedIndex = -1 Then
                concreteSpanTypeCbx.SelectedIndex = 0
            End If
        Else
            ' Disabled, emptied and hidden, so no stale concrete span type remains selectable
            ' under other codes.
            Me.concreteSpanTypeCbx.Enabled = False
            concreteSpanTypeCbx.Items.Clear()
            Me.concreteSpanTypeCbx.Visible = False
            Me.concreteSpanTypeLbl.Visible = False
        End If

        SetFiberOrMesh()

        meshLayerCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
            .ReinforcementDefaults.LayerList
        meshLayerCbx.DisplayMember = "DisplayValue"
        meshLayerCbx.ValueMember = "Value"
        ' Either the New Zealand locale or the AS/NZS 2327 code switches to the NZ mesh type list.
        If ProjectManager.CurrentLocal.Name = "New Zealand" Or
            ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            meshTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .ReinforcementDefaults.TypeNZList
        Else
            meshTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .ReinforcementDefaults.TypeList
        End If
        studsDiaCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
            .StudDefaults.DiametersList

        studsDiaCbx.DisplayMember = "DisplayValue"
        studsDiaCbx.ValueMember = "Value"
        studsAccountCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
            .StudDefaults.AccountsList

        ' Eurocode gets its own bar diameter list; every other design code uses the BS list.
        If ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
            barDiaCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .BarDefaults.ECDiametersList
        Else
            barDiaCbx.DataSource = ProjectManager.Defaults.GeneralDefault _
                .BarDefaults.BSDiametersList
        End If
        barDiaCbx.DisplayMember = "DisplayValue"
        barDiaCbx.ValueMember = "Value"
        ' Span type is locked for this deck under Eurocode. This test reads curProject_iCode,
        ' whereas the checks above use CurrentDesignCode.Name.
        If structureData.Sheeting.Deck_Name = "MelneNia 225" AndAlso ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then
            Me.spanTypeCbx.Enabled = False
        Else
            Me.spanTypeCbx.Enabled = True
        End If


        ' For this client the automatic modular ratio box is forced on. It is never cleared here
        ' for other clients.
        If ComSlabRes.MelneNiaResourcesManager.Client = SciMelneNiaUIClient.Telrafen Then
            autoModularRatioChk.Checked = True
        End If


        ' The short-term modular ratio input and its label appear only under AS/NZS 2327.
        txtConcreteShortModularRatio.Visible = If(ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327", True, False)
        lblConcreteShortModularRatio.Visible = If(ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327", True, False)
        ' The label is reset on every call, so moving away from AS/NZS 2327 drops the "(L)" suffix
        ' set below.
        Me.lblConcreteModularRatio.Text = "Modular ratio :"

        If ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then
            Me.lblConcreteModularRatio.Text = "Modular ratio (L):"
        End If

        UpdateASNZSEcm()
    End Sub

#End Region

    ''' <summary>
    ''' Reloads the whole control from the current project. Handlers stay detached for the entire
    ''' fill so that setting values does not run the change handlers on half-loaded data.
    ''' </summary>
    Public Sub LoadData()
        RemoveHandlers()
        ' Must come before InitializeUI, which reads structureData to choose lists and may write a
        ' default slab type back into it.
        structureData = ProjectManager.Project.ComdeckStructure
        InitializeUI()
        loadSheetingData()
        loadSpanData()
        loadConcreteData()
        loadStudsData()
        loadMeshOrFiberData()
        loadBarData()

        ' Reattached last, so that only later user edits fire the change handlers.
        AddHandlers()
    End Sub

    ''' <summary>
    ''' Selects the stored sheeting values in the combos bound by InitializeUI.
    ''' </summary>
    Private Sub loadSheetingData()
        Dim thki As String = CStr(structureData.Sheeting.Thickness)
        ' Only one-character strings are padded. For example, a thickness of 1 becomes "1" and
        ' then "1.0", while "0.9" or "10" stay unchanged.
        If thki.Length = 1 Then thki = thki + ".0"
        sheetingProfileCbx.Value = structureData.Sheeting.Deck_Name.ToString
        sheetingYieldCbx.Value = structureData.Sheeting.Deck_Py.ToString
        ' Both Value and Text are set, so the thickness shows even if the padded string is not an
        ' item of the bound thickness list.
        sheetingThkCbx.Value = thki
        sheetingThkCbx.Text = thki
    End Sub

End Class
