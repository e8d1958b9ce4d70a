' Handles user edits on the slab structure input panel. Combo and text-box events read the current
' selection, look up profiles, grades, reinforcement and fire data through ProjectManager, then
' write results into structureData and the project while rebinding the dependent combos. Choosing
' a yield rebinds the thickness list, and a thickness that has no matching profile makes the code
' search the deck's other grades and switch the yield. Choosing a profile rebuilds the fire method
' and fire resistance combos, which are found by name on the top-level form, and resets the bar
' axis distance and stud diameter rules. While the thickness combo's Tag is non-Nothing, the
' thickness handler ignores text changes, so code can set thickness without re-entering it.
Imports System.Math
Imports ComSlabController
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors

Partial Public Class StructureControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signatures for the control's notification events; the showMessage event carries a string
    ''' with inline HTML-style tags, as the yield handler builds it.
    ''' </summary>
    Public Delegate Sub ClearResultEventHandler()
    Public Delegate Sub RepaintCrossSectionEventHandler()
    Public Delegate Sub RepaintGeneralArrangementGraphEventHandler()
    Public Delegate Sub ResetFireDesignMethodEventHandler()
    Public Delegate Sub showMessageEventHandler(ByVal msg As String)

    Private Sub ProfileYieldCbMouseEnter(sender As Object, e As EventArgs) Handles sheetingYieldCbx.SelectionChanged
        ' Only two yield values get an explanatory text; any other yield raises an empty message.
        Dim msg As String = "<b><font size='4'>Profile yield:</font></b><br/>"
        If sheetingYieldCbx.Text = "550N" Then
            msg = msg + "This gauge is only available in New Zealand."
        ElseIf sheetingYieldCbx.Text = "S280" Then
            msg = msg + "This gauge is available for the MelneNia 46 profile only."
        Else
            msg = ""
        End If
        RaiseEvent showMessage(msg)
        'end of show message
        If sheetingYieldCbx.SelectedIndex = -1 Then
            Exit Sub
        End If
        Dim deckname As String = structureData.Sheeting.Deck_Name
        Dim deckYield As String = sheetingYieldCbx.Items(sheetingYieldCbx.SelectedIndex).DisplayText

        ' Rebinds the thickness combo to the thicknesses of the chosen deck and grade, which may
        ' drop the thickness that was showing.
        Dim thkList As List(Of String) =
            ComSlabController.ProjectManager.CurrentLocal.GetProfile(structureData.Sheeting.Deck_Name) _
                .GetGradeByName(sheetingYieldCbx.Items(sheetingYieldCbx.SelectedIndex).DisplayText) _
                .ThicknessList
        sheetingThkCbx.DataSource = thkList

        Dim defaultDeckThk = ComSlabController.ProjectManager.CurrentLocal.GetProfile(deckname) _
                   .GetGradeByName(deckYield).DefaultThickness
        Dim sheetingThk As String = sheetingThkCbx.Value
        ' Looks up the exact profile for the current code, deck, thickness and yield; Nothing
        ' means the current thickness is not offered in this grade.
        Dim selectedProfile As SciProfile = ComSlabController.ProjectManager.GetProfile(ComSlabController.ProjectManager.CurrentDesignCode.Name, deckname, sheetingThk, deckYield)


        If selectedProfile Is Nothing Then
            ' The non-Nothing Tag makes sheetingThkCbx_TextChanged return at once, so setting the
            ' grade's default thickness here does not start its search of other grades; the Tag is
            ' cleared straight after.
            sheetingThkCbx.Tag = New System.Object
            sheetingThkCbx.Value = defaultDeckThk
            sheetingThkCbx.Tag = Nothing
        End If

    End Sub

    Private Sub SetFiberOrMesh()
        ' The full reinforcement type list is offered only for these profiles, and for MelneNia E60
        ' only when the project code is not BS5950. All other profiles get mesh alone.
        If structureData.Sheeting.Deck_EqName = "MelneNia 51+" OrElse structureData.Sheeting.Deck_EqName = "MelneNia 51" OrElse structureData.Sheeting.Deck_EqName = "MelneNia SR" OrElse structureData.Sheeting.Deck_EqName = "MelneNia 60" OrElse structureData.Sheeting.Deck_EqName = "MelneNia 80" OrElse (structureData.Sheeting.Deck_EqName = "MelneNia E60" AndAlso Not (structureData.Sheeting.Deck_EqName = "MelneNia E60" AndAlso ProjectManager.Project.Job_Props.curProject_iCode = "BS5950")) Then
            meshOrFiberCbx.DataSource = ProjectManager.CurrentDesignCode.ReinforcementDefaults.ReinforcementTypeList
            meshOrFiberCbx.DisplayMember = "DisplayValue"
            meshOrFiberCbx.ValueMember = "Value"
        Else
            meshOrFiberCbx.DataSource = Nothing
            meshOrFiberCbx.Items.Clear()
            ' Adds a single item with data value 1 shown as "Mesh", and selects it.
            meshOrFiberCbx.Items.Add(1, "Mesh")
            meshOrFiberCbx.SelectedIndex = 0
        End If
    End Sub

    Private Sub StructureControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Maps a property key to its input control; any key not listed moves no focus.
    ''' </summary>
    Public Sub SetFocus(ByVal propName As String)
        If propName = "barAxis" Then
            barAxisDistTxt.Focus()
        ElseIf propName = "meshCover" Then
            meshCoverTxt.Focus()
        ElseIf propName = "mesh" Then
            meshTypeCbx.Focus()
        ElseIf propName = "stud" Then
            studsDiaCbx.Focus()
        ElseIf propName = "bar" Then
            barDiaCbx.Focus()
        ElseIf propName = "side1" Then
            spanLength1Txt.Focus()
        ElseIf propName = "side2" Then
            spanLength2txt.Focus()
        ElseIf propName = "suppWidth" Then
            spanSupportWidthTxt.Focus()
        End If
    End Sub

    Private Sub updatePropWidthTxt()
        ' A Deck_Prop of zero disables the prop width input; any other value enables it.
        If ProjectManager.Project.ComdeckStructure.Span.Deck_Prop = 0 Then
            spanPropWidthTxt.Enabled = False
        Else
            spanPropWidthTxt.Enabled = True
        End If
    End Sub

    Private Sub updateSpanSide2Txt()
        ' Single spans and one-end cantilevers have one span length, so the second length box is
        ' disabled; this also stops the length handlers from running NoPropping_Scenario.
        If ProjectManager.Project.ComdeckStructure.Span.SpanType = Enums.Spantype.Cantilever_one_end Or ProjectManager.Project.ComdeckStructure.Span.SpanType = Enums.Spantype.SingleSpan Then
            spanLength2txt.Enabled = False
        Else
            spanLength2txt.Enabled = True
        End If
    End Sub

    Private Sub updateStudInputs()
        ' With no stud diameter, the stud account combo is forced to its second item and locked,
        ' and the studs-per-rib box is disabled. A non-zero diameter re-enables the combo only.
        If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia = 0.0 Then
            studsAccountCbx.Enabled = False
            studsAccountCbx.SelectedIndex = 1
            StudNoPerRibTxt.Enabled = False
        Else
            studsAccountCbx.Enabled = True
        End If
    End Sub

    Private Sub updateBarInputs()
        ' A bar diameter of zero disables the bar axis distance and yield inputs.
        If ProjectManager.Project.ComdeckStructure.Bar.Bar_dia = 0.0 Then
            barAxisDistTxt.Enabled = False
            barYieldTxt.Enabled = False
        Else
            barAxisDistTxt.Enabled = True
            barYieldTxt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The same pattern is used by each hover handler below: only while the list is dropped down,
    ''' the hovered element's context text (the list item under the pointer) is passed to the
    ''' matching message method.
    ''' </summary>
    Private Sub sheetingProfileCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles sheetingProfileCbx.MouseEnterElement
        If sheetingProfileCbx.DroppedDown = True Then
            showProfeTypeMessage(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub sheetingThkCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles sheetingThkCbx.MouseEnterElement
        If sheetingThkCbx.DroppedDown = True Then
            showProfileThkMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub spanTypeCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles spanTypeCbx.MouseEnterElement
        If spanTypeCbx.DroppedDown Then
            showSpanTypeMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub concreteSpanTypeCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles concreteSpanTypeCbx.MouseEnterElement
        If concreteSpanTypeCbx.DroppedDown = True Then
            showConcreteSpanTypeMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub spanProppingCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles spanProppingCbx.MouseEnterElement
        If spanProppingCbx.DroppedDown = True Then
            showPropingMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub concreteTypeCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles concreteTypeCbx.MouseEnterElement
        If concreteTypeCbx.DroppedDown = True Then
            ShowConcreteTypeMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub meshOrFiberCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles meshOrFiberCbx.MouseEnterElement
        If meshOrFiberCbx.DroppedDown = True Then
            showMeshOrFibreMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub fiberDosageCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles fiberDosageCbx.MouseEnterElement
        If fiberDosageCbx.DroppedDown = True Then
            showDosageMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    Private Sub studsAccountCbx_MouseEnterElement(sender As Object, e As UIElementEventArgs) Handles studsAccountCbx.MouseEnterElement
        If studsAccountCbx.DroppedDown = True Then
            showStudsAccountMsg(e.Element.GetContext().ToString)
        End If
    End Sub

    ' adds functionality for by default setting bar axis distance to 70 for MelneNia 210 and 225
    Private Sub sheetingProfileCbx_SelectionChanged(sender As Object, e As EventArgs) Handles sheetingProfileCbx.SelectionChanged
        ' The top-level form must contain controls with these names, or indexing the empty Find
        ' result throws.
        Dim fireDesignMethodCB As UltraComboEditor = DirectCast(Me.TopLevelControl.Controls.Find("fireDesignMethodCB", True)(0), UltraComboEditor)
        Dim fireResistanceCB As UltraComboEditor = DirectCast(Me.TopLevelControl.Controls.Find("fireResistanceCB", True)(0), UltraComboEditor)

        ' The reinforcement type is read from the project's current MeshOrFiber setting; its fire
        ' defaults supply every method and period list below.
        Dim reinType As Reinforcement = ProjectManager.CurrentDesignCode.GetReinforcementType(
            ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType)

        ProjectManager.setCurrentProfile()

        ' BS5950 with MelneNia 210, 225 or 100: the Simple method is removed from the choices and
        ' the method is forced to Mesh_Deck.
        If (Not IsNothing(sheetingProfileCbx.SelectedItem)) AndAlso (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 100") AndAlso ProjectManager.CurrentDesignCode.Name = "BS5950" Then

            ' If no method matches "Simple", Find yields the type's default and Remove then
            ' removes nothing.
            Dim fireDesignMethodPredicate As New Profile.FireDesignMethodPredicateClass("Simple")
            Dim simpleFireMethod = reinType.FireDesignDefaults.FireDesignMethodList.Find(AddressOf fireDesignMethodPredicate.PredicateFunction)

            ' The list is copied so that removing an entry leaves the reinforcement type's own
            ' method list intact.
            Dim FireMethodList As New List(Of FireDesignMethod)(reinType.FireDesignDefaults.FireDesignMethodList)
            FireMethodList.Remove(simpleFireMethod)

            fireDesignMethodCB.Items.Clear()
            fireDesignMethodCB.DataSource = FireMethodList
            fireDesignMethodCB.DisplayMember = "DisplayValue"
            fireDesignMethodCB.ValueMember = "Value"
            fireDesignMethodCB.DataBind()
            ProjectManager.Project.Design.FireDes.Fire_Meth = CType(Enums.Fire_Meth.Mesh_Deck, Integer)
            fireDesignMethodCB.Value = ProjectManager.Project.Design.FireDes.Fire_Meth

            ' The previous period is captured before the combo is cleared so that it can be
            ' restored if the new list still offers it.
            Dim previousFireResistance As String = fireResistanceCB.Value
            fireResistanceCB.Items.Clear()
            Dim fireResistanceList As List(Of String)

            If reinType.DisplayValue = "Fibre" Then
                ' For fibre, the copied period list from the "Fire Engineering" method loses its
                ' fifth and sixth entries; RemoveRange needs at least six entries or it throws.
                fireResistanceList = New List(Of String)(reinType.GetFireDesignMethod("Fire Engineering").FireResistancePeriodList)
                fireResistanceList.RemoveRange(4, 2)
            Else
                fireResistanceList = reinType.GetFireDesignMethod(Enums.Fire_Meth.Simple).FireResistancePeriodList
            End If

            fireResistanceCB.DataSource = fireResistanceList
            fireResistanceCB.DisplayMember = "DisplayValue"
            fireResistanceCB.ValueMember = "Value"
            fireResistanceCB.DataBind()
            ' Restores the previous period when still listed. For example, a previous "60" is kept
            ' if present in the new list; otherwise the default period of the method now stored in
            ' Fire_Meth is used.
            fireResistanceCB.Value = IIf(fireResistanceList.Contains(previousFireResistance), previousFireResistance, reinType.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).DefaultFireResistancePeriod)

        ElseIf (Not IsNothing(sheetingProfileCbx.SelectedItem)) AndAlso (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 46") AndAlso ProjectManager.CurrentDesignCode.IsECOrASNZS() Then

            ' Removes the method whose predicate matches "Mesh + Deck Method" from a copy of the
            ' list, leaving the source list unchanged.
            Dim fireDesignMethodPredicate As New Profile.FireDesignMethodPredicateClass("Mesh + Deck Method")
            Dim meshdeckFireMethod = reinType.FireDesignDefaults.FireDesignMethodList.Find(AddressOf fireDesignMethodPredicate.PredicateFunction)

            Dim FireMethodList As New List(Of FireDesignMethod)(reinType.FireDesignDefaults.FireDesignMethodList)
            FireMethodList.Remove(meshdeckFireMethod)

            fireDesignMethodCB.Items.Clear()
            fireDesignMethodCB.DataSource = FireMethodList
            fireDesignMethodCB.DisplayMember = "DisplayValue"
            fireDesignMethodCB.ValueMember = "Value"
            fireDesignMethodCB.DataBind()
            ProjectManager.Project.Design.FireDes.Fire_Meth = CType(Enums.Fire_Meth.Mesh_Deck, Integer)
            fireDesignMethodCB.Value = ProjectManager.Project.Design.FireDes.Fire_Meth

            Dim previousFireResistance As String = fireResistanceCB.Value
            fireResistanceCB.Items.Clear()
            Dim fireResistanceList As List(Of String)

            ' For fibre, no new period list is bound in this branch.
            If reinType.DisplayValue <> "Fibre" Then
                fireResistanceList = reinType.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).FireResistancePeriodList
                fireResistanceCB.DataSource = fireResistanceList
                fireResistanceCB.DisplayMember = "DisplayValue"
                fireResistanceCB.ValueMember = "Value"
                fireResistanceCB.DataBind()
                fireResistanceCB.Value = IIf(fireResistanceList.Contains(previousFireResistance), previousFireResistance, reinType.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).DefaultFireResistancePeriod)
            Else
                'do nothing
            End If

        Else

            ' The default branch offers the full method list and keeps whatever method the project
            ' already stores.
            fireDesignMethodCB.DataSource = reinType.FireDesignDefaults.FireDesignMethodList
            fireDesignMethodCB.DisplayMember = "DisplayValue"
            fireDesignMethodCB.ValueMember = "Value"
            fireDesignMethodCB.DataBind()
            fireDesignMethodCB.Value = ProjectManager.Project.Design.FireDes.Fire_Meth

            Dim previousFireResistance As String = fireResistanceCB.Value
            fireResistanceCB.Items.Clear()

            If reinType.DisplayValue = "Fibre" Then
                ' Fibre forces its own method under EC or AS/NZS (2, Fibre + Deck, as the design
                ' panel does) and Fire_Eng otherwise. The period list below follows that method.
                ProjectManager.Project.Design.FireDes.Fire_Meth = CType(IIf(ProjectManager.CurrentDesignCode.IsECOrASNZS(), 2, Enums.Fire_Meth.Fire_Eng), Integer)

            End If
            'consider fire engineering
            Dim fireResistanceList As List(Of String) = reinType.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).FireResistancePeriodList
            fireResistanceCB.DataSource = fireResistanceList
            fireResistanceCB.DisplayMember = "DisplayValue"
            fireResistanceCB.ValueMember = "Value"
            fireResistanceCB.DataBind()
            fireResistanceCB.Value = IIf(fireResistanceList.Contains(previousFireResistance), previousFireResistance, reinType.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).DefaultFireResistancePeriod)

        End If
        'modify  bar axis default distance for specific profiles melnenia 210 and 225 only

        If (Not IsNothing(sheetingProfileCbx.SelectedItem)) AndAlso (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225") Then
            ' Runs on every profile change, so any axis distance the user typed is overwritten;
            ' the value is also written to the bar defaults so later defaults use it.
            barAxisDistTxt.Text = "70"
            ProjectManager.Defaults.GeneralDefault.BarDefaults.AxisDistance = "70"
        Else
            barAxisDistTxt.Text = "30"
            ProjectManager.Defaults.GeneralDefault.BarDefaults.AxisDistance = "30"
        End If

        ' True for MelneNia 100, 210 and 225: studs are fixed to the first diameter and locked.
        If (Not IsNothing(sheetingProfileCbx.SelectedItem)) AndAlso (Not (sheetingProfileCbx.SelectedItem.DisplayText <> "MelneNia 100" AndAlso sheetingProfileCbx.SelectedItem.DisplayText <> "MelneNia 210") OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225") Then
            studsDiaCbx.SelectedIndex = 0
            studsDiaCbx.Enabled = False
        Else
            studsDiaCbx.Enabled = True
        End If

        ' Shows the profile message for the new selection after all dependent inputs have been
        ' updated.
        showProfeTypeMessage(sheetingProfileCbx.Text)

    End Sub
    ''' <summary>
    ''' Locks propping when the two span lengths differ. For example, 3.0 and 3.2 give a difference
    ''' of 0.2 ≥ 0.1, so the propping combo is reset to its first item and disabled with the prop
    ''' width box. With 3.0 and 3.05 the difference is 0.05, so both are re-enabled. If either text
    ''' does not parse, Single.Parse throws and the catch leaves the controls unchanged.
    ''' </summary>
    Private Sub NoPropping_Scenario()

        Try
            Dim diffNum As Single = Math.Abs(Single.Parse(spanLength2txt.Text) - Single.Parse(spanLength1Txt.Text))
            If diffNum >= 0.1 Then
                spanProppingCbx.Enabled = False
                spanPropWidthTxt.Enabled = False
                spanProppingCbx.SelectedIndex = 0
            Else
                spanProppingCbx.Enabled = True
                spanPropWidthTxt.Enabled = True
            End If
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both span length boxes share this handler, and it only runs while the second length is
    ''' enabled.
    ''' </summary>
    Private Sub spanLength1Txt_ValueChanged_1(sender As Object, e As EventArgs) Handles spanLength2txt.ValueChanged, spanLength1Txt.ValueChanged
        If spanLength2txt.Enabled Then
            NoPropping_Scenario()
        End If
    End Sub

    Private Sub TxtBox_Leave(sender As Object, e As EventArgs) Handles concreteSlabDepthTxt.Leave, spanPropWidthTxt.Leave, concreteModularRatioTxt.Leave, concreteWetDensitytxt.Leave, concreteDryDensityTxt.Leave, meshYieldTxt.Leave, meshCoverTxt.Leave, spanSupportWidthTxt.Leave, spanLength1Txt.Leave, spanLength2txt.Leave, barYieldTxt.Leave, barAxisDistTxt.Leave, StudNoPerRibTxt.Leave, txtConcreteShortModularRatio.Leave
        'if they leave leave a text box empty, they will go back to it.
        Try
            Dim txtBx As UltraTextEditor = CType(sender, UltraTextEditor)
            ' A lone "." counts as empty, as does blank text.
            If txtBx.Text = "." Or txtBx.Text = "" Then
                MsgBox("Please enter a value for this field")
                ' Focus is queued with BeginInvoke so that it runs after the current focus change
                ' has finished, rather than inside the Leave event.
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() txtBx.Focus()))
            Else
                Exit Sub
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub sheetingThkCbx_TextChanged(sender As Object, e As EventArgs) Handles sheetingThkCbx.TextChanged
        ' A non-Nothing Tag marks a thickness change made by code, which is ignored.
        If sheetingThkCbx.Tag IsNot Nothing Then
            Exit Sub
        End If

        Dim deckname As String = structureData.Sheeting.Deck_Name
        ' Unlike the yield handler, this does not check for a missing yield selection; an index of
        ' -1 makes the item lookup throw.
        Dim deckYield As String = sheetingYieldCbx.Items(sheetingYieldCbx.SelectedIndex).DisplayText

        Dim thkList As List(Of String) =
            ComSlabController.ProjectManager.CurrentLocal.GetProfile(structureData.Sheeting.Deck_Name) _
                .GetGradeByName(sheetingYieldCbx.Items(sheetingYieldCbx.SelectedIndex).DisplayText) _
                .ThicknessList
        ' Rebinding the data source here re-reads the thicknesses for the current deck and yield
        ' before the selected value is checked.
        sheetingThkCbx.DataSource = thkList

        Dim defaultDeckThk = ComSlabController.ProjectManager.CurrentLocal.GetProfile(deckname) _
                   .GetGradeByName(deckYield).DefaultThickness
        Dim sheetingThk As String = sheetingThkCbx.Value
        Dim selectedProfile As SciProfile = ProjectManager.GetProfile(ComSlabController.ProjectManager.CurrentDesignCode.Name, deckname, sheetingThk, deckYield)

        If selectedProfile Is Nothing Then
            ' Tries each grade of the same deck, in list order, for one that offers the chosen
            ' thickness. The first match sets both Deck_Py and the yield combo to that grade and
            ' stops. If no grade matches, nothing changes.
            For Each localProfile As Profile In ComSlabController.ProjectManager.CurrentLocal.ProfileList
                If localProfile.Name = deckname Then
                    For Each profileGrade As Grade In localProfile.GradeList
                        selectedProfile = ProjectManager.GetProfile(ComSlabController.ProjectManager.CurrentDesignCode.Name, deckname, sheetingThk, profileGrade.Name)
                        If selectedProfile IsNot Nothing Then
                            structureData.Sheeting.Deck_Py = profileGrade.Name
                            sheetingYieldCbx.Value = profileGrade.Name
                            Exit Sub
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    Private Sub autoModularRatioChk_CheckedChanged(sender As Object, e As EventArgs) Handles autoModularRatioChk.CheckedChanged
        ' Checked locks both modular ratio inputs and lets UpdateASNZSEcm fill them. Unchecked
        ' lets the user type them.
        If autoModularRatioChk.Checked Then
            concreteModularRatioTxt.Enabled = False
            txtConcreteShortModularRatio.Enabled = False
            structureData.Concrete.Auto_modular_ratio = True
        Else
            concreteModularRatioTxt.Enabled = True
            txtConcreteShortModularRatio.Enabled = True
            structureData.Concrete.Auto_modular_ratio = False
        End If
        UpdateASNZSEcm()
    End Sub

    Private Sub concreteModularRatioTxt_ValueChanged(sender As Object, e As EventArgs)
        Dim tempVal As String = concreteModularRatioTxt.Value
        ' Double.TryParse stores 0 when the text does not parse, so an invalid entry sets the
        ' long-term ratio to zero.
        Double.TryParse(tempVal, structureData.Concrete.Slab_alpha_L)
        UpdateASNZSEcm()
    End Sub


    Private Sub txtConcreteShortModularRatio_ValueChanged(sender As Object, e As EventArgs)
        Dim tempVal As String = txtConcreteShortModularRatio.Value
        ' Same parsing rule as the long-term ratio: unparseable text stores 0 in the short-term
        ' ratio.
        Double.TryParse(tempVal, structureData.Concrete.Slab_alpha_S)
        UpdateASNZSEcm()
    End Sub

    Private Sub UpdateASNZSEcm()
        'Compute Modular ratios for AS NZ
        If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            If structureData.Concrete.Auto_modular_ratio Then
                ' In auto mode, the short and long-term ratios are recomputed and written back
                ' into both text boxes.
                structureData.Concrete.Slab_alpha_S = structureData.Concrete.Calc_ASNZS_Slab_alpha_S()
                structureData.Concrete.Slab_alpha_L = structureData.Concrete.Calc_ASNZS_Slab_alpha_L()
                concreteModularRatioTxt.Text = structureData.Concrete.Slab_alpha_L
                txtConcreteShortModularRatio.Text = structureData.Concrete.Slab_alpha_S
            End If
            Dim europsf_psi1 As Single = ProjectManager.Project.Design.PSI.Europsf_psi1
            Dim slab_alpha_S As Single = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_S
            Dim slab_alpha_L As Single = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_L
            ' Combines the long and short-term ratios weighted by psi1. For example, psi1 0.4,
            ' long-term 20 and short-term 8 give 0.4×20 + 0.6×8 = 12.8.
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha = europsf_psi1 * slab_alpha_L + (1.0F - europsf_psi1) * slab_alpha_S
        End If
    End Sub

End Class
