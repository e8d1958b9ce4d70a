' These routines keep the control's design-settings editors in sync with the current design
' object. The Init routines copy values from the design's fire, partial-load, deflection-limit and
' PSI sections into text and combo boxes, choosing lists, labels and which boxes are enabled by
' the design code and client type. Edits go back through two shared handlers, one for the numeric
' text boxes and one for the combo boxes; each picks its target field by comparing the sender, and
' each raises ClearResult. Assigning Text or Value while these handlers are attached can raise
' their events, so RemoveHandlers and AddHandlers detach and reattach them. A keypress filter
' limits typing to digits, backspace and the dot.
Imports ComSlabController

Partial Public Class DesignControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Detaches exactly the set of handlers that AddHandlers attaches. Keep the two lists in step:
    ''' a control listed only in AddHandlers would get another subscription on each call, and one
    ''' listed only here would never be detached.
    ''' </summary>
    Private Sub RemoveHandlers()

        RemoveHandler constructionStage2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler constructionStage1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler imposedLoad2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler imposedLoad1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler totalLoad2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler totalLoad1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler partialFireTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler partialDeadLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler partialImposedLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler partialSuperLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler partialFrequencyTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler constructionStageNp1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler constructionStageNp2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler proportionLiveLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler psiL1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler psiL2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        RemoveHandler psiL3Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged

        ' All four combo boxes share one selection handler, which tells them apart by sender.
        RemoveHandler shearDesignMethodCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged
        RemoveHandler imposedCategoryCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged

        RemoveHandler fireResistanceCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged
        RemoveHandler fireDesignMethodCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged

    End Sub
    ''' <summary>
    ''' Calling this twice without RemoveHandlers in between subscribes each handler twice, so every
    ''' edit would be written twice and ClearResult raised twice.
    ''' </summary>
    Private Sub AddHandlers()
        AddHandler constructionStage2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler constructionStage1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler imposedLoad2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler imposedLoad1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler totalLoad2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler totalLoad1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler partialFireTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler partialDeadLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler partialImposedLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler partialSuperLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler partialFrequencyTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler constructionStageNp1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler constructionStageNp2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler proportionLiveLoadTxt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler psiL1Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler psiL2Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged
        AddHandler psiL3Txt.ValueChanged, AddressOf cnstructionStage1Txt_ValueChanged

        AddHandler shearDesignMethodCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged
        AddHandler imposedCategoryCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged

        AddHandler fireResistanceCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged
        AddHandler fireDesignMethodCb.SelectionChanged, AddressOf imposedCategoryCb_SelectionChanged
    End Sub
    ''' <summary>
    ''' The reinforcement type comes from the project's slab reinforcement setting and supplies the
    ''' fire method list. The method must be selected before the period list is loaded, because that
    ''' list belongs to the method found through GetFireDesignMethod(Fire_Meth).
    ''' </summary>
    Private Sub InitFireDesign()
        Dim reinfType As Reinforcement = ProjectManager.CurrentDesignCode.GetReinforcementType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType)
        fireDesignMethodCb.DataSource = reinfType.FireDesignDefaults.FireDesignMethodList
        ' With these members set, each item shows its DisplayValue, and the Value assignment below
        ' selects the item whose Value matches.
        fireDesignMethodCb.DisplayMember = "DisplayValue"
        fireDesignMethodCb.ValueMember = "Value"
        fireDesignMethodCb.Value = design.FireDes.Fire_Meth

        fireResistanceCb.DataSource = reinfType.GetFireDesignMethod(design.FireDes.Fire_Meth).FireResistancePeriodList
        ' Fire_Prd is numeric, so it is converted to a string to match the string values in the
        ' period list.
        fireResistanceCb.Value = design.FireDes.Fire_Prd.ToString

        ' For Eurocode and AS/NZS 2327 the box is disabled, but it is still filled with the stored
        ' proportion on the next line.
        If (ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327") Then
            proportionLiveLoadTxt.Enabled = False
        Else
            proportionLiveLoadTxt.Enabled = True
        End If

        proportionLiveLoadTxt.Text = design.FireDes.Fire_Pro

        ' Unlike the fire lists, the longitudinal shear methods come from the design code and not
        ' from the reinforcement type. The choice is stored in FireDes.LongShear_Meth.
        shearDesignMethodCb.DataSource = ProjectManager.CurrentDesignCode.ShearMethodDefaults.LongitudinalShearMethodList
        shearDesignMethodCb.DisplayMember = "DisplayValue"
        shearDesignMethodCb.ValueMember = "Value"
        shearDesignMethodCb.Value = design.FireDes.LongShear_Meth

    End Sub
    ''' <summary>
    ''' The frequency box shows PartialLoads.ILoad_NFL next to the four partial factors.
    ''' </summary>
    Private Sub InitPartialLoad()

        partialDeadLoadTxt.Text = design.PartialLoads.Psf_Dead
        partialSuperLoadTxt.Text = design.PartialLoads.Psf_SDead
        partialImposedLoadTxt.Text = design.PartialLoads.Psf_Live
        partialFireTxt.Text = design.PartialLoads.Psf_Fire
        partialFrequencyTxt.Text = design.PartialLoads.ILoad_NFL

        ' Eurocode and AS/NZS 2327 lock the fire and superimposed dead-load factors. Other codes
        ' unlock them.
        If (ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327") Then
            partialFireTxt.Enabled = False
            partialSuperLoadTxt.Enabled = False
        Else
            partialFireTxt.Enabled = True
            partialSuperLoadTxt.Enabled = True
        End If

        ' This check runs after the code-based one, so the Light client disables four factors
        ' whatever the design code. The frequency box stays editable.
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.SciMelneNiaUIClient.Light Then
            partialDeadLoadTxt.Enabled = False
            partialSuperLoadTxt.Enabled = False
            partialImposedLoadTxt.Enabled = False
            partialFireTxt.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Fills the eight deflection-limit boxes: four construction-stage limits, then the imposed and
    ''' total load limits.
    ''' </summary>
    Private Sub InitDefliction()
        constructionStage1Txt.Text = design.DeflictionLimit.ILoad_Cdl
        constructionStage2Txt.Text = design.DeflictionLimit.ILoad_CdlA
        constructionStageNp1Txt.Text = design.DeflictionLimit.ILoad_Cdlnp
        constructionStageNp2Txt.Text = design.DeflictionLimit.ILoad_CdlAnp

        imposedLoad1Txt.Text = design.DeflictionLimit.Iload_Idl
        imposedLoad2Txt.Text = design.DeflictionLimit.ILoad_IdlA
        totalLoad1Txt.Text = design.DeflictionLimit.ILoad_Tdl
        totalLoad2Txt.Text = design.DeflictionLimit.ILoad_TdlA

    End Sub

    ''' <summary>
    ''' For BS5950, group 5 of m_MainBar is hidden and none of its controls is filled. For any code
    ''' other than BS5950, Eurocode and AS/NZS 2327, the group is shown but the category list is not
    ''' assigned here.
    ''' </summary>
    Private Sub InitPSI()
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            Me.m_MainBar.Groups.Item(5).Visible = False
        Else
            Me.m_MainBar.Groups.Item(5).Visible = True

            If ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                imposedCategoryCb.DataSource = ProjectManager.DefaultEurocodeCodeData.PSI.CategoryList

                ' All three labels take psiL1lbl's Tag as their template and replace its "Value"
                ' placeholder with 0, 1 and 2 here, or with s, l and c for AS/NZS 2327.
                psiL1lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "0")
                psiL2lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "1")
                psiL3lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "2")
            End If

            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                imposedCategoryCb.DataSource = ProjectManager.DefaultASNZSCodeData.PSI.CategoryList
                psiL1lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "s")
                psiL2lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "l")
                psiL3lbl.Value = psiL1lbl.Tag.ToString.Replace("Value", "c")
            End If

            imposedCategoryCb.DisplayMember = "DisplayValue"
            imposedCategoryCb.ValueMember = "Value"
            ' The category is converted to a string to match the list's Value member.
            imposedCategoryCb.Value = design.PSI.Imposed_Category.ToString
            ' Both codes keep their three factors in the same Europsf_psi0 to Europsf_psi2 fields.
            psiL1Txt.Text = design.PSI.Europsf_psi0
            psiL2Txt.Text = design.PSI.Europsf_psi1
            psiL3Txt.Text = design.PSI.Europsf_psi2

        End If

    End Sub
    ''' <summary>
    ''' Shared by all numeric boxes. sender.Text is bound late because sender is typed Object.
    ''' Blank, a lone "." or text that Double.Parse rejects in the current culture, such as "1.2.3",
    ''' returns before any write, so the design keeps its previous value and results are not
    ''' cleared.
    ''' </summary>
    Private Sub cnstructionStage1Txt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If design Is Nothing Then Exit Sub
        If sender.Text = "." Or sender.Text = "" Then
            Exit Sub
        Else
            Try
                Double.Parse(sender.Text)
            Catch ex As Exception
                Exit Sub
            End Try
        End If

        ' The construction-stage limits are parsed directly into their fields. The branches below
        ' assign the text and rely on implicit conversion, except the proportion, which is parsed
        ' explicitly.
        If sender Is constructionStage1Txt Then
            Double.TryParse(constructionStage1Txt.Text, design.DeflictionLimit.ILoad_Cdl)
        ElseIf sender Is constructionStage2Txt Then
            Double.TryParse(constructionStage2Txt.Text, design.DeflictionLimit.ILoad_CdlA)
        ElseIf sender Is constructionStageNp1Txt Then
            Double.TryParse(constructionStageNp1Txt.Text, design.DeflictionLimit.ILoad_Cdlnp)
        ElseIf sender Is constructionStageNp2Txt Then
            Double.TryParse(constructionStageNp2Txt.Text, design.DeflictionLimit.ILoad_CdlAnp)
        ElseIf sender Is imposedLoad1Txt Then
            design.DeflictionLimit.Iload_Idl = imposedLoad1Txt.Text
        ElseIf sender Is imposedLoad2Txt Then
            design.DeflictionLimit.ILoad_IdlA = imposedLoad2Txt.Text
        ElseIf sender Is totalLoad1Txt Then
            design.DeflictionLimit.ILoad_Tdl = totalLoad1Txt.Text
        ElseIf sender Is totalLoad2Txt Then
            design.DeflictionLimit.ILoad_TdlA = totalLoad2Txt.Text
        ElseIf sender Is partialDeadLoadTxt Then
            design.PartialLoads.Psf_Dead = partialDeadLoadTxt.Text
        ElseIf sender Is partialSuperLoadTxt Then
            design.PartialLoads.Psf_SDead = partialSuperLoadTxt.Text
        ElseIf sender Is partialImposedLoadTxt Then
            design.PartialLoads.Psf_Live = partialImposedLoadTxt.Text
        ElseIf sender Is partialFireTxt Then
            design.PartialLoads.Psf_Fire = partialFireTxt.Text
        ElseIf sender Is partialFrequencyTxt Then
            design.PartialLoads.ILoad_NFL = partialFrequencyTxt.Text
        ElseIf sender Is proportionLiveLoadTxt Then
            design.FireDes.Fire_Pro = Double.Parse(proportionLiveLoadTxt.Text)
        ElseIf sender Is psiL1Txt Then
            design.PSI.Europsf_psi0 = psiL1Txt.Text
        ElseIf sender Is psiL2Txt Then
            design.PSI.Europsf_psi1 = psiL2Txt.Text
        ElseIf sender Is psiL3Txt Then
            design.PSI.Europsf_psi2 = psiL3Txt.Text
        End If

        ' Runs after any accepted number, even when the sender matches no branch.
        RaiseEvent ClearResult()
    End Sub
    ''' <summary>
    ''' Exits when design is Nothing, and also for a fire method or period with no Value. In those
    ''' cases ClearResult is not raised.
    ''' </summary>
    Private Sub imposedCategoryCb_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If design Is Nothing Then Exit Sub

        If sender Is fireDesignMethodCb Then
            If fireDesignMethodCb.Value Is Nothing Then Exit Sub
            design.FireDes.Fire_Meth = fireDesignMethodCb.Value
            Dim reinfType As Reinforcement = ProjectManager.CurrentDesignCode.GetReinforcementType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType)
            ' A new method brings its own period list, so the stored period is selected again in
            ' it.
            fireResistanceCb.DataSource = reinfType.GetFireDesignMethod(design.FireDes.Fire_Meth).FireResistancePeriodList
            ' For BS5950 with method 2 the shown period is capped at 120. A stored 180 selects
            ' "120", while 90 selects "90". Fire_Prd itself changes only if that selection raises
            ' the period box's own event, which reaches the branch below.
            If design.FireDes.Fire_Meth = 2 AndAlso (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If design.FireDes.Fire_Prd <= 120 Then
                    fireResistanceCb.Value = design.FireDes.Fire_Prd.ToString
                Else
                    fireResistanceCb.Value = "120"
                End If

            Else
                fireResistanceCb.Value = design.FireDes.Fire_Prd.ToString
            End If
        ElseIf sender Is fireResistanceCb Then
            ' The period list values are strings, so the selection is parsed back to a number.
            ' Fire_Prd stays unchanged when a reloaded list holds no period to select.
            If fireResistanceCb.Value Is Nothing Then Exit Sub
            design.FireDes.Fire_Prd = Double.Parse(fireResistanceCb.Value)
        ElseIf sender Is shearDesignMethodCb Then
            ' The shear method is stored without a Nothing check.
            design.FireDes.LongShear_Meth = shearDesignMethodCb.Value
        ElseIf sender Is imposedCategoryCb Then
            ' The category is stored first, so updatePSIValues runs against the newly chosen
            ' category.
            design.PSI.Imposed_Category = imposedCategoryCb.Value
            updatePSIValues()
        End If

        RaiseEvent ClearResult()
    End Sub

    ''' <summary>
    ''' Digits, backspace (ChrW(8)) and "." pass. Every other key is marked Handled and not
    ''' inserted, so a minus sign or a comma decimal separator cannot be typed. Several dots can
    ''' still be typed, and the ValueChanged parse check rejects that text.
    ''' </summary>
    Private Sub Text_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles proportionLiveLoadTxt.KeyPress, constructionStage2Txt.KeyPress, constructionStage1Txt.KeyPress, imposedLoad1Txt.KeyPress, imposedLoad2Txt.KeyPress, totalLoad1Txt.KeyPress, totalLoad2Txt.KeyPress, constructionStageNp1Txt.KeyPress, constructionStageNp2Txt.KeyPress, partialFireTxt.KeyPress, partialDeadLoadTxt.KeyPress, partialImposedLoadTxt.KeyPress, partialSuperLoadTxt.KeyPress, partialFrequencyTxt.KeyPress, psiL1Txt.KeyPress, psiL2Txt.KeyPress, psiL3Txt.KeyPress
        If Not Char.IsDigit(e.KeyChar) Then
            If Not (e.KeyChar = Microsoft.VisualBasic.ChrW(8) Or e.KeyChar = ".") Then
                e.Handled = True
            End If
        End If
    End Sub
End Class
