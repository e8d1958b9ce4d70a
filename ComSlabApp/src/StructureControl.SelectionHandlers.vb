' Keeps the slab structure editors and the shared structureData in step. The load routines copy
' stored span, concrete, stud, mesh/fibre and bar values into the editors and then call the update
' helpers that adjust dependent inputs. The selection and value handlers do the reverse: they
' write each edit back into structureData, then raise ClearResult and, for most editors,
' RepaintCrossSection or RepaintGeneralArrangementGraph so the host drops old results and redraws.
' Picking a sheeting profile starts a cascade that rebinds thickness, yield, slab depth and
' span-type lists. The span-type box is bound to either the continuity list or the
' span-configuration list, and the chosen value goes into ConType or SpanType, which loadSpanData
' mirrors when reading back.
Imports C1.Win.C1PrintDocument
Imports ComSlabController

Imports ComSlabController.SB_CONSTANTS
Imports System.Runtime.InteropServices
Imports PelnoTia.DataManagement
Imports UI = Infragistics.Win.UltraWinEditors

Partial Public Class StructureControl
    Inherits UserControl

#Region "Private Function"
    ''' <summary>
    ''' Fills the span editors from structureData. The field read into spanTypeCbx has to match the
    ''' list the sheeting handler bound for the project's current equivalent deck name, so both
    ''' places test the same two names.
    ''' </summary>
    Private Sub loadSpanData()
        ' Span Type: Span_3 = 1, Span_2 = 0
        ' in the database the ConType (Continuous Type) was used for this setting
        ' The SpanType value was therefore never used for Melnenia 210 and Melnenia 225
        ' New field setup for V8 - ConType = Only 1 span or continuous, and SpanType = specific span configuration
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" _
            Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
            ' For MelneNia 210/225 the span box is bound to the continuity list, so it shows
            ' ConType instead of SpanType.
            spanTypeCbx.Value = structureData.Span.ConType
        Else
            spanTypeCbx.Value = structureData.Span.SpanType
        End If

        ' Span lengths and widths are shown as text; spanLength1Txt_ValueChanged parses them back
        ' with Double.TryParse.
        spanLength1Txt.Value = structureData.Span.Span1.ToString()
        spanLength2txt.Value = structureData.Span.Span2.ToString()

        '  applies to the concrete propping data
        spanProppingCbx.Value = structureData.Span.Deck_Prop
        spanPropWidthTxt.Value = structureData.Span.PropWidth.ToString
        spanSupportWidthTxt.Value = structureData.Span.SupWidth.ToString

        ' Runs once the propping selection and both widths are loaded; the span combo handler
        ' calls it again whenever Deck_Prop changes.
        updatePropWidthTxt()

        ' initialise side 2
        updateSpanSide2Txt()
    End Sub
    ''' <summary>
    ''' Fills the concrete editors. Under AS/NZS 2327 the modular ratio box is overwritten with
    ''' Slab_alpha_L, and Slab_alpha_S goes into the separate short modular ratio box.
    ''' </summary>
    Private Sub loadConcreteData()
        ' concrete
        concreteGradeCbx.Value = structureData.Concrete.Slab_Class
        concreteTypeCbx.Value = structureData.Concrete.Slab_Type
        concreteModularRatioTxt.Value = structureData.Concrete.Slab_alpha
        'ASNZS 2327
        If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            concreteModularRatioTxt.Value = structureData.Concrete.Slab_alpha_L
            txtConcreteShortModularRatio.Value = structureData.Concrete.Slab_alpha_S
        End If

        concreteSlabDepthTxt.Value = structureData.Concrete.Slab_h
        concreteWetDensitytxt.Value = structureData.Concrete.Slab_rhoW
        concreteDryDensityTxt.Value = structureData.Concrete.Slab_rhoD
        autoModularRatioChk.Checked = structureData.Concrete.Auto_modular_ratio

    End Sub
    ''' <summary>
    ''' Shows the stored stud values, with Stud_use and Stud_no as strings, then lets
    ''' updateStudInputs adjust the dependent inputs; the studs handler calls it again when the
    ''' diameter changes.
    ''' </summary>
    Private Sub loadStudsData()
        ' Studs
        studsDiaCbx.Value = structureData.Studs.Stud_dia
        studsAccountCbx.Value = structureData.Studs.Stud_use.ToString()
        StudNoPerRibTxt.Text = structureData.Studs.Stud_no.ToString
        updateStudInputs()
    End Sub
    ''' <summary>
    ''' The mesh type is stored as a code and shown through GetMeshEnumType(...).DisplayValue, so
    ''' the combo's value here is the display text, not the stored code.
    ''' </summary>
    Public Sub loadMeshOrFiberData()
        ' Mesh Or Fibers
        meshTypeCbx.Value = ProjectManager.GetMeshEnumType(structureData.MeshOrFiber.Mesh_type).DisplayValue
        meshLayerCbx.Value = structureData.MeshOrFiber.Mesh_layer
        meshYieldTxt.Value = structureData.MeshOrFiber.Mesh_py
        meshCoverTxt.Value = structureData.MeshOrFiber.Mesh_cover

        ' The dosage list is bound before the stored dosage is assigned, so the value is set
        ' against a populated list.
        fiberDosageCbx.DataSource = ProjectManager.Defaults.GeneralDefault.ReinforcementDefaults.DosageList
        fiberDosageCbx.Value = structureData.MeshOrFiber.Fiber_novomesh
        meshOrFiberCbx.Value = structureData.MeshOrFiber.Slab_ReinFType

        ' updateMeshOrFibre reads Slab_ReinFType from structureData, not from the combo, so the
        ' layout follows the stored type even if the combo's change handler does not run.
        updateMeshOrFibre()

    End Sub
    ''' <summary>
    ''' Shows the stored bar values, then runs updateBarInputs, which the bar handler also calls
    ''' after a diameter change.
    ''' </summary>
    Public Sub loadBarData()
        barDiaCbx.Value = structureData.Bar.Bar_dia
        barYieldTxt.Value = structureData.Bar.Bar_py
        barAxisDistTxt.Value = structureData.Bar.Bar_yr

        updateBarInputs()

    End Sub
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Rebinds the profile list to the current locale's profiles.
    ''' </summary>
    Public Sub ChangeSheetingProfile()
        ' Value and display are both the profile name, so the sheeting handler can compare the
        ' value with "MelneNia 210" and "MelneNia 225".
        sheetingProfileCbx.DataSource = ProjectManager.CurrentLocal.ProfileList
        sheetingProfileCbx.DisplayMember = "Name"
        sheetingProfileCbx.ValueMember = "Name"
    End Sub
#End Region

#Region " Event Handlers"

    ''' <summary>
    ''' One handler for the profile, thickness and yield combos, chosen by sender. Apart from the
    ''' early return on an empty profile, each path ends by calling setCurrentProfile and raising
    ''' ClearResult and RepaintCrossSection.
    ''' </summary>
    Private Sub sheeting_Selection_Changed(sender As Object, e As EventArgs)

        If sender Is sheetingProfileCbx Then
            ' An empty profile selection returns before any data is written or any event is
            ' raised.
            If sheetingProfileCbx.Value Is String.Empty Then Return
            ' load default grade and thickness
            Dim ProfileName As String

            ' The span type is locked only for MelneNia 210/225 under Eurocode or AS/NZS 2327.
            ' Under other codes it stays editable for these profiles too.
            If (sheetingProfileCbx.Value = "MelneNia 210" _
                    OrElse sheetingProfileCbx.Value = "MelneNia 225") _
                AndAlso ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
                spanTypeCbx.Enabled = False
            Else
                spanTypeCbx.Enabled = True
            End If

            ' Disable the Fire Resistance Design Method selection if the MelneNia 210 or MelneNia 225 profile is not selected.
            If (sheetingProfileCbx.Value <> "MelneNia 210" AndAlso sheetingProfileCbx.Value <> "MelneNia 225") _
                AndAlso ProjectManager.CurrentDesignCode.IsECOrASNZS() Then
                ' Raised only under Eurocode or AS/NZS when the new profile is neither of the two
                ' named profiles.
                RaiseEvent ResetFireDesignMethod()
            End If

            ' These handlers are detached because the code below sets the thickness, yield and
            ' slab depth editors itself. Left attached, those assignments would re-enter this
            ' handler and concreteSlabDepthTxt_ValueChanged partway through the cascade. They are
            ' attached again once the slab depth is written.
            RemoveHandler sheetingThkCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
            RemoveHandler sheetingThkCbx.TextChanged, AddressOf sheetingThkCbx_TextChanged
            RemoveHandler sheetingYieldCbx.SelectionChanged, AddressOf sheeting_Selection_Changed

            RemoveHandler concreteSlabDepthTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged

            ' Deck_Name holds the profile name, and every GetProfile lookup below uses it as the
            ' key.
            structureData.Sheeting.Deck_Name = sheetingProfileCbx.Value
            ProfileName = sheetingProfileCbx.Value

            ' The thickness list and its default come from the profile's default grade, looked up
            ' by name through GetGradeByName.
            sheetingThkCbx.DataSource = ProjectManager.CurrentLocal.GetProfile(ProfileName).GetGradeByName(ProjectManager.CurrentLocal.GetProfile(ProfileName).DefaultGrade).ThicknessList
            sheetingThkCbx.Value = ProjectManager.CurrentLocal.GetProfile(ProfileName).GetGradeByName(ProjectManager.CurrentLocal.GetProfile(ProfileName).DefaultGrade).DefaultThickness

            ' The thickness is parsed from the value just set from DefaultThickness; it is stored
            ' directly because the thickness handler is detached.
            structureData.Sheeting.Thickness = Double.Parse(sheetingThkCbx.Value)

            'Databind yield
            sheetingYieldCbx.DataSource = ProjectManager.CurrentLocal.GetProfile(ProfileName).GradeList
            sheetingYieldCbx.Value = ProjectManager.CurrentLocal.GetProfile(ProfileName).DefaultGrade
            ' The yield box is bound to the profile's grade list, and the default grade becomes
            ' Deck_Py.
            structureData.Sheeting.Deck_Py = sheetingYieldCbx.Value

            ' The slab depth resets to the profile's own depth and is written to both the box and
            ' structureData, since the slab depth handler is detached and would not store it.
            concreteSlabDepthTxt.Value = ProjectManager.CurrentLocal.GetProfile(structureData.Sheeting.Deck_Name).SlabDepth
            structureData.Concrete.Slab_h = concreteSlabDepthTxt.Value

            AddHandler sheetingThkCbx.SelectionChanged, AddressOf sheeting_Selection_Changed
            AddHandler sheetingThkCbx.TextChanged, AddressOf sheetingThkCbx_TextChanged
            AddHandler sheetingYieldCbx.SelectionChanged, AddressOf sheeting_Selection_Changed

            AddHandler concreteSlabDepthTxt.ValueChanged, AddressOf concreteSlabDepthTxt_ValueChanged

            ' Runs after the new profile name and slab depth are stored.
            SetFiberOrMesh()

            ' This tests the project's equivalent deck name, not the combo value, so the outcome
            ' depends on what the project holds once setCurrentProfile has run for earlier
            ' selections.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" _
                Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
                ' MelneNia 210/225 list continuity options instead of span configurations. Their
                ' choice is stored in ConType, which loadSpanData reads back for these two
                ' profiles.
                spanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.SpanDefaults.ConTypeList
                spanTypeCbx.DisplayMember = "DisplayValue"
                spanTypeCbx.ValueMember = "Value"
                ' SpanType is fixed at 1 for these profiles while the box holds ConType; the
                ' fire-period rule in the span handlers tests SpanType = 1.
                structureData.Span.SpanType = 1
                spanTypeCbx.Value = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultConType
                updateSpanSide2Txt()
                'MelneNia 210/225 might have previously selected a stud diameter of 13mm or 16mm for AS2327 composite slab design, if so, reselect the first option if the slab is non-composite or EC4
                studsDiaCbx.SelectedIndex = 0
                ' Stud usage and studs per rib cannot be edited while one of these two profiles is
                ' chosen.
                studsAccountCbx.Enabled = False
                StudNoPerRibTxt.Enabled = False
            Else
                ' For other profiles the box lists span configurations. ConType goes back to its
                ' default, and the box gets the default span type.
                spanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.SpanDefaults.TypeList
                spanTypeCbx.DisplayMember = "DisplayValue"
                spanTypeCbx.ValueMember = "Value"
                ' Update the ConType to the Default Span Type Continuous or Non-Continuous
                ' in the database the ConType (Continuous Type) was used for this setting
                ' V8 - The SpanType value was used for this setting
                structureData.Span.ConType = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultConType
                spanTypeCbx.Value = ProjectManager.Defaults.GeneralDefault.SpanDefaults.DefaultType
            End If

        ElseIf sender Is sheetingThkCbx Then

            Try
                ' A thickness that does not parse is ignored, so the previous Thickness stays in
                ' structureData.
                structureData.Sheeting.Thickness = Double.Parse(sheetingThkCbx.Value)
            Catch ex As Exception

            End Try

        ElseIf sender Is sheetingYieldCbx Then
            structureData.Sheeting.Deck_Py = sheetingYieldCbx.Value
        End If

        ' Runs for all three senders once their data is stored, so the current profile reflects
        ' the latest deck settings.
        ProjectManager.setCurrentProfile()
        RaiseEvent ClearResult()
        RaiseEvent RepaintCrossSection()
    End Sub

    Private Sub span_TextEditors_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Handles the span-type and propping combos. Both paths end with ClearResult and a general
    ''' arrangement repaint.
    ''' </summary>
    Private Sub span_ComBox_Selection_Changed(sender As Object, e As EventArgs)

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        ' For the two named profiles the value is stored as ConType, and the concrete span type
        ' box is emptied and hidden. For other profiles it is stored as SpanType, and under
        ' Eurocode or AS/NZS the concrete span list depends on it.
        If sender Is spanTypeCbx Then

            ' MelneNia 210/225
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" Or _
                ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then

                ' in the database the ConType (Continuous Type) was used for this setting
                ' V8 - Now need to record both the ConType (Continuous Type) and SpanType values
                structureData.Span.ConType = spanTypeCbx.Value

                ' Eliminate the Concrete Span Type ComboBox
                concreteSpanTypeCbx.Enabled = False
                concreteSpanTypeCbx.Items.Clear()
                concreteSpanTypeCbx.Visible = False
                concreteSpanTypeLbl.Visible = False

            Else

                If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                    concreteSpanTypeCbx.Visible = True
                    concreteSpanTypeLbl.Visible = True
                Else
                    concreteSpanTypeCbx.Visible = False
                    concreteSpanTypeLbl.Visible = False
                End If

                ' For all other MelneNia profiles
                ' V8 - Now need to record both the ConType (Continuous Type) and SpanType values
                structureData.Span.SpanType = spanTypeCbx.Value
                updateSpanSide2Txt()

                ' Add the required Concrete Span Types to the Concrete Span Combo Box LT/931597060
                If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                    ' Example: a span value of 1 (Span_3 in the note in loadSpanData) binds the
                    ' full list and selects index 1. Any other value, such as 0, binds the cut
                    ' list and selects index 0.
                    If spanTypeCbx.Value = 1 Then
                        concreteSpanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.ConcreteSpanTypeListFull
                        concreteSpanTypeCbx.DisplayMember = "DisplayValue"
                        concreteSpanTypeCbx.ValueMember = "Value"
                        ' DataBind runs before SelectedIndex so the index refers to the list just
                        ' bound.
                        concreteSpanTypeCbx.DataBind()
                        concreteSpanTypeCbx.SelectedIndex = 1
                    Else
                        concreteSpanTypeCbx.DataSource = ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.ConcreteSpanTypeListCut
                        concreteSpanTypeCbx.DisplayMember = "DisplayValue"
                        concreteSpanTypeCbx.ValueMember = "Value"
                        concreteSpanTypeCbx.DataBind()
                        concreteSpanTypeCbx.SelectedIndex = 0
                    End If
                    concreteSpanTypeCbx.Enabled = True
                    concreteSpanTypeCbx.Visible = True
                    concreteSpanTypeLbl.Visible = True
                End If

            End If

            ' Read after the branch above has rebound or cleared the box, so it reflects that
            ' branch's choice.
            structureData.Span.ConcreteSpanType = concreteSpanTypeCbx.Value

            ' For one client build, under Eurocode or AS/NZS, the fire period is set to 30 in both
            ' the fire combo and the project. This happens when the project's ConcreteSpanType is
            ' 0, its SpanType is 1 and Fire_Meth is 0.
            If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.PelnoTiaFlorUIClient.WHI Then
                ' V7 - FIRE RESISTANCE AUTOMATICALLY 30 min
                If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                    If ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType = 0 AndAlso ProjectManager.Project.ComdeckStructure.Span.SpanType = 1 AndAlso ProjectManager.Project.Design.FireDes.Fire_Meth = 0 Then
                        ' Find searches every child control under the top-level control, and
                        ' taking item (0) requires a control named fireResistanceCB to exist
                        ' there.
                        Dim fireResistanceCB As UI.UltraComboEditor = CType(TopLevelControl.Controls.Find("fireResistanceCB", True)(0), UI.UltraComboEditor)
                        fireResistanceCB.Value = 30
                        ProjectManager.Project.Design.FireDes.Fire_Prd = 30
                    End If
                End If
            End If

        ElseIf sender Is spanProppingCbx Then

            '   applies to the concrete propping data
            structureData.Span.Deck_Prop = spanProppingCbx.Value
            ' Refreshes the prop width input after the new propping choice is stored in Deck_Prop.
            updatePropWidthTxt()

        End If

        RaiseEvent ClearResult()
        RaiseEvent RepaintGeneralArrangementGraph()

    End Sub

    ''' <summary>
    ''' Wired through Handles. It applies the same 30-minute fire rule as the span-type handler, so
    ''' changing only the concrete span type can also set the fire period.
    ''' </summary>
    Private Sub concreteSpanType_ComBox_Selection_Changed(sender As Object, e As EventArgs) Handles concreteSpanTypeCbx.SelectionChanged

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        structureData.Span.ConcreteSpanType = concreteSpanTypeCbx.Value

        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.PelnoTiaFlorUIClient.WHI Then
            ' V7 - FIRE RESISTANCE AUTOMATICALLY 30 min
            If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                If ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType = 0 AndAlso ProjectManager.Project.ComdeckStructure.Span.SpanType = 1 AndAlso ProjectManager.Project.Design.FireDes.Fire_Meth = 0 Then
                    Dim fireResistanceCB As UI.UltraComboEditor = CType(TopLevelControl.Controls.Find("fireResistanceCB", True)(0), UI.UltraComboEditor)
                    fireResistanceCB.Value = 30
                    ProjectManager.Project.Design.FireDes.Fire_Prd = 30
                End If
            End If
        End If

        RaiseEvent ClearResult()
        RaiseEvent RepaintGeneralArrangementGraph()

    End Sub

    ''' <summary>
    ''' Handles the concrete grade and type combos; UpdateASNZSEcm and ClearResult run for either
    ''' sender.
    ''' </summary>
    Private Sub concrete_ComBox_Selection_Changed(sender As Object, e As EventArgs)

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        If sender Is concreteGradeCbx Then
            structureData.Concrete.Slab_Class = concreteGradeCbx.Value
        ElseIf sender Is concreteTypeCbx Then

            structureData.Concrete.Slab_Type = concreteTypeCbx.Value
            ' Lookup chain: Slab_Type gives a default concrete entry, and that entry's
            ' DisplayValue selects the matching concrete standard from the current design code.
            Dim ConStandard = ProjectManager.CurrentDesignCode.GetConcrete(ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete(structureData.Concrete.Slab_Type).DisplayValue)
            ' A new type reloads the grade list, default grade, densities and modular ratio from
            ' that standard, replacing any values typed earlier.
            concreteGradeCbx.DataSource = ConStandard.GradeList
            concreteGradeCbx.Value = ConStandard.DefaultGrade
            concreteWetDensitytxt.Text = ConStandard.WetDensity
            concreteDryDensityTxt.Text = ConStandard.DryDensity
            concreteModularRatioTxt.Text = ConStandard.ModularRatio

            'ASNZS 2327
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                ' Under AS/NZS 2327 the main ratio box shows ModularRatio_L instead of
                ' ModularRatio, and ModularRatio_S fills the short ratio box.
                concreteModularRatioTxt.Text = ConStandard.ModularRatio_L
                txtConcreteShortModularRatio.Text = ConStandard.ModularRatio_S
            End If

        End If

        UpdateASNZSEcm()

        RaiseEvent ClearResult()
    End Sub

    Private Sub concrete_TextEditors_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub studs_ComBox_Selection_Changed(sender As Object, e As EventArgs)

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        ' Only a diameter change calls updateStudInputs; a usage change is just stored.
        If sender Is studsDiaCbx Then
            structureData.Studs.Stud_dia = studsDiaCbx.Value
            updateStudInputs()
        ElseIf sender Is studsAccountCbx Then
            structureData.Studs.Stud_use = studsAccountCbx.Value
        End If

        RaiseEvent ClearResult()
        RaiseEvent RepaintCrossSection()

    End Sub


    ''' <summary>
    ''' Stores the edited mesh or fibre field; only a change of reinforcement type calls
    ''' updateMeshOrFibre to switch the layout.
    ''' </summary>
    Private Sub meshOrFiber_ComBox_Selection_Changed(sender As Object, e As EventArgs)

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        If sender Is meshTypeCbx Then
            structureData.MeshOrFiber.Mesh_type = meshTypeCbx.Value
        ElseIf sender Is meshLayerCbx Then
            structureData.MeshOrFiber.Mesh_layer = meshLayerCbx.Value
        ElseIf sender Is fiberDosageCbx Then
            ' Integer.Parse throws on a dosage value that is not a whole number.
            structureData.MeshOrFiber.Fiber_novomesh = Integer.Parse(fiberDosageCbx.Value)
        ElseIf sender Is meshOrFiberCbx Then
            structureData.MeshOrFiber.Slab_ReinFType = meshOrFiberCbx.Value
            updateMeshOrFibre()
        End If

        RaiseEvent ClearResult()
        RaiseEvent RepaintCrossSection()
    End Sub
    ''' <summary>
    ''' Type 0 shows only the fibre dosage inputs and moves them to fixed positions; type 1 shows
    ''' the mesh inputs and the layer box. Any other value changes no visibility, but the event
    ''' below is still raised.
    ''' </summary>
    Private Sub updateMeshOrFibre()
        If structureData.MeshOrFiber.Slab_ReinFType = 0 Then
            meshTypeCbx.Visible = False
            meshYieldTxt.Visible = False
            meshCoverTxt.Visible = False
            meshTypeLbl.Visible = False
            meshCoverLbl.Visible = False
            meshYieldLbl.Visible = False
            coverUnitLbl.Visible = False
            yieldUnitLbl.Visible = False

            DosageLbl.Visible = True
            fiberDosageCbx.Visible = True
            meshLayerCbx.Visible = False
            fibreLayerLbl.Visible = False
            DosageLbl.Location = New Point(199, 4)
            fiberDosageCbx.Location = New Point(251, 3)

        ElseIf structureData.MeshOrFiber.Slab_ReinFType = 1 Then
            meshTypeCbx.Visible = True
            meshYieldTxt.Visible = True
            meshCoverTxt.Visible = True
            meshTypeLbl.Visible = True
            meshCoverLbl.Visible = True
            meshYieldLbl.Visible = True
            coverUnitLbl.Visible = True
            yieldUnitLbl.Visible = True

            DosageLbl.Visible = False
            fiberDosageCbx.Visible = False
            meshLayerCbx.Visible = True
            fibreLayerLbl.Visible = True
        End If

        ' Raised for every call, including when the layout did not change.
        RaiseEvent ReinforcementTypeChanged(Me, Nothing)

    End Sub

    Private Sub meshOrFiber_TextEditors_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Only the diameter box is handled. Results are cleared and the cross section repainted before
    ''' updateBarInputs runs.
    ''' </summary>
    Private Sub bar_ComBox_Selection_Changed(sender As Object, e As EventArgs)

        Dim selectionBox As UI.UltraComboEditor = CType(sender, UI.UltraComboEditor)

        If sender Is barDiaCbx Then
            structureData.Bar.Bar_dia = barDiaCbx.Value
            RaiseEvent ClearResult()
            RaiseEvent RepaintCrossSection()
            updateBarInputs()
        End If

    End Sub

    Private Sub bar_TextEditors_ValueChanged(sender As Object, e As EventArgs)

    End Sub

    ' Span Value Handling
    Private Sub spanLength1Txt_ValueChanged(sender As Object, e As EventArgs)
        ' Shared by all four span text editors, picked by sender. A lone "." is skipped so a
        ' half-typed decimal is not parsed. A failed TryParse writes 0 into the target, so "abc"
        ' sets that span value to 0.
        Dim selectionBox As UI.UltraTextEditor = CType(sender, UI.UltraTextEditor)
        If selectionBox.Text = "." Then Return
        If sender Is spanLength1Txt Then
            Double.TryParse(spanLength1Txt.Value.ToString, structureData.Span.Span1)
        ElseIf sender Is spanLength2txt Then
            Double.TryParse(spanLength2txt.Value.ToString, structureData.Span.Span2)
        ElseIf sender Is spanPropWidthTxt Then
            Double.TryParse(spanPropWidthTxt.Value.ToString, structureData.Span.PropWidth)
        ElseIf sender Is spanSupportWidthTxt Then
            Double.TryParse(spanSupportWidthTxt.Value.ToString, structureData.Span.SupWidth)
        End If
        RaiseEvent ClearResult()
        RaiseEvent RepaintCrossSection()
        RaiseEvent RepaintGeneralArrangementGraph()
    End Sub

    Private Sub StudNoPerRibTxt_ValueChanged(sender As Object, e As EventArgs)
        ' A lone "." is skipped. Otherwise Stud_no takes the text through implicit conversion, and
        ' only ClearResult is raised, with no repaint.
        Dim selectionBox As UI.UltraTextEditor = CType(sender, UI.UltraTextEditor)
        If selectionBox.Text = "." Then
            Exit Sub
        ElseIf sender Is StudNoPerRibTxt Then
            structureData.Studs.Stud_no = StudNoPerRibTxt.Text
            RaiseEvent ClearResult()
        End If
    End Sub

#End Region

End Class
