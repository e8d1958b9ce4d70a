' Supplies the context help text for the design-options inputs and keeps the fire-design and
' psi-factor inputs consistent with the current design code, reinforcement type and sheeting
' profile. Focus, hover and dropdown-close events on the inputs go to one dispatcher, which picks
' a markup string by sender and design code and passes it on through the ShowMessage event. Combo
' boxes instead go through three helpers that raise the event themselves. The fire-design routine
' rebinds both fire combo boxes and writes the chosen method number back into the project. The
' leave handler stops the user leaving a numeric box empty, with a shared flag preventing nested
' prompts.
Imports System.Windows.Forms
Imports ComSlabController

Partial Public Class DesignControl
    Inherits UserControl

#Region "Events"

    ''' <summary>
    ''' Signature for the hint event; the string is HTML-like markup (bold, font size, line breaks,
    ''' anchors), so a listener must render those tags rather than show raw text.
    ''' </summary>
    Public Delegate Sub ShowMessageEventHandler(msg As String)
    ''' <summary>
    ''' Parameterless signature for a clear-result notification; nothing in this file raises it.
    ''' </summary>
    Public Delegate Sub ClearResultEventHandler()


#End Region

#Region "Member Variables"
    ''' <summary>
    ''' True only while the empty-field message box is open, so that Leave events fired during the
    ''' prompt or the refocus are ignored instead of opening a second prompt.
    ''' </summary>
    Private _promptingForValue As Boolean


#End Region


#Region "Mouse Enter and leave"
    ''' <summary>
    ''' Single dispatcher for focus (Enter), hover (MouseEnter) and dropdown close (AfterCloseUp) on
    ''' the design inputs. It finds which control raised the event by reference comparison and
    ''' builds a message for the active design code. Combo boxes hand off to a helper and leave
    ''' early; every other path ends by raising ShowMessage once. Re-entering a control rebuilds the
    ''' text, so switching design code changes the hint without extra wiring.
    ''' </summary>
    Private Sub constructionStageNp1Txt_MouseEnter(sender As Object, e As EventArgs) Handles constructionStageNp1Txt.Enter, constructionStageNp2Txt.Enter,
             constructionStage2Txt.Enter, constructionStage1Txt.Enter, imposedLoad1Txt.Enter,
             imposedLoad2Txt.Enter, totalLoad1Txt.Enter, totalLoad2Txt.Enter, partialFireTxt.Enter, partialDeadLoadTxt.Enter,
             partialImposedLoadTxt.Enter, partialSuperLoadTxt.Enter, partialFrequencyTxt.Enter, proportionLiveLoadTxt.Enter,
             fireDesignMethodCb.Enter, fireResistanceCb.Enter, shearDesignMethodCb.Enter,
             psiL1Txt.Enter, psiL2Txt.Enter, psiL3Txt.Enter, imposedCategoryCb.Enter,
             constructionStageNp1Txt.MouseEnter, constructionStageNp2Txt.MouseEnter,
             constructionStage2Txt.MouseEnter, constructionStage1Txt.MouseEnter, imposedLoad1Txt.MouseEnter,
             imposedLoad2Txt.MouseEnter, totalLoad1Txt.MouseEnter, totalLoad2Txt.MouseEnter, partialFireTxt.MouseEnter, partialDeadLoadTxt.MouseEnter,
             partialImposedLoadTxt.MouseEnter, partialSuperLoadTxt.MouseEnter, partialFrequencyTxt.MouseEnter, proportionLiveLoadTxt.MouseEnter,
             fireDesignMethodCb.MouseEnter, fireResistanceCb.MouseEnter, shearDesignMethodCb.MouseEnter, imposedCategoryCb.MouseEnter,
            psiL1Txt.MouseEnter, psiL2Txt.MouseEnter, psiL3Txt.MouseEnter, fireDesignMethodCb.AfterCloseUp, fireResistanceCb.AfterCloseUp, shearDesignMethodCb.AfterCloseUp,
                                                                                                            imposedCategoryCb.AfterCloseUp

        ' Stays empty for any sender or design-code name that no branch matches, so the listener
        ' then receives an empty string; for example, imposedLoad1Txt under a code other than the
        ' three named ones.
        Dim msg As String = ""

        If sender Is Me.constructionStage1Txt Then
            msg = "<b><font size='4'>Construction stage deflection limit (span/):</font></b><br/>" & _
                  "• The additional concrete weight due to ponding is taken into account in the loading calculation"
        ElseIf sender Is Me.constructionStage2Txt Then
            msg = "<b><font size='4'>Construction stage deflection limit (absolute/):</font></b><br/>" & _
                 "• The additional concrete weight due to ponding is taken into account in the loading calculation"

        ElseIf sender Is Me.constructionStageNp1Txt Then
            msg = "<b><font size='4'>Construction stage deflection limit (no ponding) (span/):</font></b><br/>" & _
                  "• The additional concrete weight due to ponding is not taken into account in the loading calculation."

        ElseIf sender Is Me.constructionStageNp2Txt Then
            msg = "<b><font size='4'>Construction stage deflection limit(no ponding) (absolute/):</font></b><br/>" & _
                  "• The additional concrete weight due to ponding is not taken into account in the loading calculation."

        ElseIf (sender Is Me.imposedLoad1Txt) Then
            ' Design codes are matched by exact name string, so a code whose Name differs in
            ' spelling or spacing falls through every branch and leaves msg empty.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Imposed load deflection (span/):</font></b><br/>" & _
              "• Program default is the recommended value from BS5950 Part 4."
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Imposed load deflection (span/):</font></b><br/>" & _
                   "• Program default is the recommended value from the EN 1990 National Annex."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Imposed load deflection (span/):</font></b><br/>" & _
                  "• Default values given for typical cases. See AS/NZS 2327, Table B1 for case specific deflection limitations."
            End If

        ElseIf (sender Is Me.imposedLoad2Txt) Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Imposed load deflection (absolute/):</font></b><br/>" & _
                       "• Program default is the recommended value from BS5950 Part 4."
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Imposed load deflection (absolute/):</font></b><br/>" & _
                 "• Program default is the recommended value from the EN 1990 National Annex."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Imposed load deflection (absolute/):</font></b><br/>" & _
                  "• Default values given for typical cases. See AS/NZS 2327, Table B1 for case specific deflection limitations."
            End If

        ElseIf (sender Is Me.totalLoad1Txt) Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Total load deflection (span/):</font></b><br/>" & _
                   "• Program default is the recommended value from BS5950 Part 4."
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Total load deflection (span/):</font></b><br/>" & _
                   "• Program default is the recommended value from the EN 1990 National Annex."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Total load deflection (span/):</font></b><br/>" & _
                   "• Default values given for typical cases. See AS/NZS 2327, Table B1 for case specific deflection limitations."

            End If
        ElseIf (sender Is Me.totalLoad2Txt) Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Total load deflection (absolute/):</font></b><br/>" & _
                "• Program default is the recommended value from BS5950 Part 4."
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Total load deflection (absolute/):</font></b><br/>" & _
                 "• Program default is the recommended value from the EN 1990 National Annex."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Total load deflection (absolute/):</font></b><br/>" & _
                   "• Default values given for typical cases. See AS/NZS 2327, Table B1 for case specific deflection limitations."
            End If
        ElseIf sender Is Me.partialDeadLoadTxt Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Dead load partial safety factor:</font></b><br/>" & _
                         "• Program default is the recommended value from BS5950 Part 4."
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Dead load partial safety factor:</font></b><br/>" & _
                         "• Program default is the recommended value from the EN 1990 National Annex."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Dead load partial safety factor:</font></b><br/>" & _
                         "• Default values given for typical cases. See AS/NZS 2327, Table B1 for case specific deflection limitations."

            End If
        ElseIf sender Is Me.partialFireTxt Then
            ' Fixed text, shown under every design code; it names BS5950 limits even when another
            ' code is active.
            msg = "<b><font size='4'>Fire loading partial safety factor:</font></b><br/>" & _
                    "• Applicable to non-permanent imposed loads (1.0 for permanent loads)<br/>" & _
                         "• Program default is conservative<br/>" & _
                         "• For environments other than escape stairs and lobbies BS5950 permits 0.8<br/>" & _
                         "• For general office environments BS5950 permits 0.5"

        ElseIf sender Is Me.partialFrequencyTxt Then
            msg = "<b><font size='4'>Natural frequency limit:</font></b><br/>" & _
              "• Dynamic sensitivity is checked in accordance with <a href=""http://steelbiz.org/Home/GenerateResourceView?ResourceID=1004434"">SCI publication P354</a>"
            ' Only AS/NZS 2327 adds a second bullet to the natural frequency hint; the base text
            ' is shared by all codes.
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = msg & "<br/>• Additional calculations considering the floor system according to AS/NZS 2327 may be required."
            End If
        ElseIf (sender Is Me.partialImposedLoadTxt) Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Imposed load partial safety factor:</font></b><br/>" & _
                 "• Program default is the recommended value from BS5950 Part 4."
            Else
                msg = "<b><font size='4'>Imposed load partial safety factor:</font></b><br/>" & _
                                     "• Program default is the recommended value from the EN 1990 National Annex."
            End If

        ElseIf (sender Is Me.partialSuperLoadTxt) Then
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Super imposed load partial safety factor:</font></b><br/>" & _
                 "• Program default is the recommended value from BS5950 Part 4."
            Else
                msg = "<b><font size='4'>Super imposed load partial safety factor:</font></b><br/>" & _
                                     "• Program default is the recommended value from the EN 1990 National Annex."
            End If

        ElseIf sender Is Me.fireDesignMethodCb Then
            ' The helper raises ShowMessage itself; Exit Sub keeps the RaiseEvent at the end from
            ' following it with an empty second message.
            ShowFireDesignMethodMsg(fireDesignMethodCb.Text)
            Exit Sub
        ElseIf sender Is Me.fireResistanceCb Then
            ' For Eurocode and AS/NZS the hint depends on the selected fire design method, so the
            ' method combo's text is passed, not the resistance combo's.
            If ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                ShowFireResistanceMsg(fireDesignMethodCb.Text, ProjectManager.CurrentDesignCode.Name)
                Exit Sub
            ElseIf (fireDesignMethodCb.Value = 1) Then
                msg = "<b><font size='4'>Fire resistance period:</font></b><br/>" & _
                         "For design periods in excess of 2 hours, select the Fire Engineering method"
            Else
                msg = ""
            End If
        ElseIf sender Is Me.shearDesignMethodCb Then
            ShowShearDesignMethodMsg(shearDesignMethodCb.Text)
            Exit Sub
        ElseIf sender Is Me.proportionLiveLoadTxt Then

            ' Under other codes msg stays empty, so the field shows no help.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                msg = "<b><font size='4'>Proportion of live load (non-permanent):</font></b><br/>" & _
                 "• The fire partial safety factor will be applied to this proportion of the imposed load " & _
                  "(1.0 to the remainder)."
            End If
        ElseIf sender Is Me.imposedCategoryCb Then
            If ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                msg = "<b><font size='4'>Building imposed load category:</font></b><br/>" &
                 "The psi factors utilised in design load combinations are in accordance with EN 1990, as modified by the National Annex if required."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                msg = "<b><font size='4'>Building imposed load category:</font></b><br/>" &
                 "The psi factors utilised in design load combinations are in accordance with AS/NZS 1170.0, Table 4.1."
            End If
        ElseIf (sender Is Me.psiL1Txt) OrElse (sender Is Me.psiL2Txt) OrElse (sender Is Me.psiL3Txt) Then
            ' The psi boxes explicitly raise an empty message, so focusing one clears the previous
            ' hint.
            msg = ""
        End If

        RaiseEvent ShowMessage(msg)

    End Sub

    ''' <summary>
    ''' Builds the longitudinal shear hint from a method display text; "m&amp;k" is the only value
    ''' tested, and every other text counts as the alternative method. Under BS5950 the alternative
    ''' gives an empty string, heading included. Under an unmatched code name only the heading is
    ''' sent.
    ''' </summary>
    Private Sub ShowShearDesignMethodMsg(text As String)
        Dim msg As String = "<b><font size='4'>Longitudinal shear method:</font></b><br/>"
        If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            If text = "m&k" Then
                msg = msg & "Longitudinal shear resistance calculated in accordance with BS5950-3.1 clause 6.4.1"
            Else
                msg = ""
            End If
        ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
            If text = "m&k" Then
                msg = msg & "Longitudinal shear resistance is calculated in accordance with EN1994-1-1 clause 9.7.3(4)-(5), " & _
                      "including the effects of end anchorage, if specified."
            Else
                msg = msg & "Longitudinal shear resistance is calculated in accordance with EN1994-1-1 clause 9.7.3(7)-(10), " & _
                     "including the effects of end anchorage, if specified."
            End If
        ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            If text = "m&k" Then
                msg = msg & "Shear connection is assessed according to AS/NZS 2327 Annex D."
            Else
                msg = msg & "Shear connection is assessed according to AS/NZS 2327 Clause 2.7.2."
            End If
        End If
        RaiseEvent ShowMessage(msg)
    End Sub
    ''' <summary>
    ''' Maps the four known fire design method display texts to their hint; any other text,
    ''' including an empty combo, raises an empty message.
    ''' </summary>
    Private Sub ShowFireDesignMethodMsg(text As String)
        Dim msg As String = ""

        If text = "Simple" Then
            msg = "<b><font size='4'>Fire design method:</font></b><br/>" & _
                                               "• Fire resistance based on a single layer of standard mesh, continuous over at least one internal support (ie. not single span slab).<br/>" & _
                                                   "• Bar reinforcement is not taken into account<br/>" & _
                                                   "• Refer <a href=""http://steelbiz.org/Handlers/ResourceLookInsideHandler.ashx?ResourceID=5601"">SCI publication SCI-P-056 </a>"
        ElseIf text = "Fire Engineering" Then
            msg = "<b><font size='4'>Fire design method:</font></b><br/>" & _
                                             "• Fire resistance based on ULS principles <br/>" & _
                                             "• Slab considered to act in bending either as simply supported or continuous element<br/>" & _
                                             "• Bar reinforcement is taken into account<br/>" & _
                                             "• Refer <a href=""http://steelbiz.org/Handlers/ResourceLookInsideHandler.ashx?ResourceID=5601"">SCI publication SCI-P-056 </a>"
        ElseIf text = "Mesh + Deck Method" Then
            msg = "<b><font size='4'>Fire design method:</font></b><br/>" & _
                                              "• Fire resistance based on a single layer of standard mesh, continuous over one or both supports.<br/>" & _
                                              "• Sagging resistance includes temperature dependent contribution due to the deck profile.<br/>" & _
                                              "• Bar reinforcement is not taken into account.<br/>" & _
                                              "• Method in accordance with SCI Report RT 1353 v03."
        ElseIf text = "Bar Method" Then
            msg = "<b><font size='4'>Fire design method:</font></b><br/>" & _
                                             "• Fire resistance based on ULS principles.<br/>" & _
                                             "• Slab considered to act in bending either as simply supported or continuous over one or both supports.<br/>" & _
                                             "• Bar reinforcement is taken into account."
        End If
        RaiseEvent ShowMessage(msg)
    End Sub

    ''' <summary>
    ''' Builds the fire resistance hint for the given fire method text. Only "Mesh + Deck Method"
    ''' and "Bar Method" produce text; other methods give an empty message.
    ''' </summary>
    Private Sub ShowFireResistanceMsg(text As String, codeName As String)
        Dim msg As String = ""
        Dim suffix As String = ""
        ' The suffix is added to the insulation sentence only for Eurocode; for AS/NZS (and BS5950
        ' when reached from the dropdown hover) the sentence ends directly with a full stop.
        If codeName = "Eurocode" Then suffix = ", refer UK National Annex to BS EN 1994-1-2 for recommendations. These values can also be found in SCI/MCRMA Publication P300 (link above)"
        If text = "Mesh + Deck Method" Then
            msg = "<b><font size='4'>Fire resistance period:</font></b><br/>" & _
                  "• For design periods in excess of 2 hours, select the Bar Method.<br/>" & _
                  $"• The fire rating required for the slab may govern slab thickness due to the minimum insulation requirements{suffix}."
        ElseIf text = "Bar Method" Then
            msg = "<b><font size='4'>Fire resistance period:</font></b><br/>" & _
                    $"• The fire rating required for the slab may govern slab thickness due to the minimum insulation requirements{suffix}."
        End If
        RaiseEvent ShowMessage(msg)
    End Sub



    ''' <summary>
    ''' Handles mouse leave for the same inputs with an empty body, so the last hint stays on
    ''' display until another enter, hover or close event replaces it.
    ''' </summary>
    Private Sub constructionStageNp1Txt_MouseLeave(sender As Object, e As EventArgs) Handles constructionStageNp1Txt.MouseLeave, constructionStageNp2Txt.MouseLeave,
        constructionStage2Txt.MouseLeave, constructionStage1Txt.MouseLeave, imposedLoad1Txt.MouseLeave,
            imposedLoad2Txt.MouseLeave, totalLoad1Txt.MouseLeave, totalLoad2Txt.MouseLeave, partialFireTxt.MouseLeave, partialDeadLoadTxt.MouseLeave,
              partialImposedLoadTxt.MouseLeave, partialSuperLoadTxt.MouseLeave, partialFrequencyTxt.MouseLeave, proportionLiveLoadTxt.MouseLeave,
          psiL1Txt.MouseLeave, psiL2Txt.MouseLeave, psiL3Txt.MouseLeave, fireDesignMethodCb.MouseLeave, fireResistanceCb.MouseLeave, shearDesignMethodCb.MouseLeave, imposedCategoryCb.MouseLeave
    End Sub

#End Region


#Region "Events"
    ''' <summary>
    ''' Rebinds the fire design method and fire resistance combos after the reinforcement type
    ''' changes. It looks up the reinforcement definition, repairs an invalid stored method, then
    ''' picks one of three list setups: BS5950 with certain profiles (the "Simple" method removed),
    ''' Eurocode or AS/NZS with certain profiles ("Mesh + Deck Method" removed), or the full list.
    ''' It ends by choosing the resistance period list and default for the resulting method.
    ''' Fire_Meth is written to the project in several places, so later steps read values set
    ''' earlier.
    ''' </summary>
    Sub UpdateFireDesignAfterReinforcementTypeChanged(sender As Object, e As EventArgs)

        ' The sheeting profile combo lives elsewhere on the form, so it is found by name through a
        ' recursive search from the top-level control; FirstOrDefault gives Nothing if no control
        ' has that name.
        Dim sheetingProfileCbx As Global.Infragistics.Win.UltraWinEditors.UltraComboEditor = CType(Me.TopLevelControl.Controls.Find("sheetingProfileCbx", True).FirstOrDefault, Global.Infragistics.Win.UltraWinEditors.UltraComboEditor)
        Dim reinft As Reinforcement = ProjectManager.CurrentDesignCode.GetReinforcementType(ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType)
        ' Resolves the stored integer method against this reinforcement type's method list;
        ' Nothing means the stored number does not apply to the new reinforcement.
        Dim firm = reinft.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth)

        If firm Is Nothing Then
            ' Falls back to the reinforcement's default method, so later GetFireDesignMethod calls
            ' using Fire_Meth see a method this reinforcement defines.
            ProjectManager.Project.Design.FireDes.Fire_Meth = reinft.FireDesignDefaults.DefaultFireDesignMethod
        End If


        ' The three profile display names are matched exactly, and only under BS5950; the same
        ' profile under another code goes to a later branch.
        If Not IsNothing(sheetingProfileCbx.SelectedItem) _
                AndAlso (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210" OrElse
                         sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225" OrElse
                         sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 100") _
                AndAlso ProjectManager.CurrentDesignCode.Name = "BS5950" Then
            ' Removes the "Simple" method from a copy of the list, so the shared defaults list is
            ' not changed and the combo offers every method except Simple.
            Dim firep = New Profile.FireDesignMethodPredicateClass("Simple")
            Dim fire As FireDesignMethod = reinft.FireDesignDefaults.FireDesignMethodList.Find(AddressOf firep.PredicateFunction)
            Dim fireresistancesLst As New List(Of FireDesignMethod)(reinft.FireDesignDefaults.FireDesignMethodList)
            fireresistancesLst.Remove(fire)

            ' Items are cleared before binding so no entries added by hand stay alongside the
            ' bound list.
            Me.fireDesignMethodCb.Items.Clear()
            Me.fireDesignMethodCb.DataSource = fireresistancesLst
            Me.fireDesignMethodCb.DisplayMember = "DisplayValue"
            Me.fireDesignMethodCb.ValueMember = "Value"
            Me.fireDesignMethodCb.DataBind()
            ' Forces method value 1 in the project and selects it in the combo, overriding
            ' whatever the user had chosen.
            ProjectManager.Project.Design.FireDes.Fire_Meth = 1
            Me.fireDesignMethodCb.Value = ProjectManager.Project.Design.FireDes.Fire_Meth
            Me.fireResistanceCb.Items.Clear()
            If reinft.DisplayValue = "Fibre" Then
                ' Fibre reinforcement takes its periods from the "Fire Engineering" method and
                ' drops the entries at indexes 4 and 5; for example, eight periods at indexes 0–7
                ' leave 0–3 and 6–7. RemoveRange throws if the list has fewer than six entries.
                Dim fireResistancesInLst As New List(Of String)(reinft.GetFireDesignMethod("Fire Engineering").FireResistancePeriodList)
                fireResistancesInLst.RemoveRange(4, 2)
                Me.fireResistanceCb.DataSource = fireResistancesInLst
            Else
                ' Non-fibre reinforcement shows the "Simple" method's period list even though
                ' Simple was just removed from the method choices.
                Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod("Simple").FireResistancePeriodList
            End If
            Me.fireResistanceCb.DisplayMember = "DisplayValue"
            Me.fireResistanceCb.ValueMember = "Value"
            Me.fireResistanceCb.DataBind()

        ElseIf Not IsNothing(sheetingProfileCbx.SelectedItem) AndAlso
                (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225" OrElse
                sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210") AndAlso ProjectManager.CurrentDesignCode.IsECOrASNZS Then
            ' Two of the three profiles, under Eurocode or AS/NZS, lose "Mesh + Deck Method" from
            ' a copied method list, in the same way as the BS5950 branch.
            Dim firep = New Profile.FireDesignMethodPredicateClass("Mesh + Deck Method")
            Dim fire As FireDesignMethod = reinft.FireDesignDefaults.FireDesignMethodList.Find(AddressOf firep.PredicateFunction)
            Dim fireresistancesLst As New List(Of FireDesignMethod)(reinft.FireDesignDefaults.FireDesignMethodList)
            fireresistancesLst.Remove(fire)


            Me.fireDesignMethodCb.Items.Clear()
            Me.fireDesignMethodCb.DataSource = fireresistancesLst
            Me.fireDesignMethodCb.DisplayMember = "DisplayValue"
            Me.fireDesignMethodCb.ValueMember = "Value"
            Me.fireDesignMethodCb.DataBind()

            ProjectManager.Project.Design.FireDes.Fire_Meth = 1
            Me.fireDesignMethodCb.Value = ProjectManager.Project.Design.FireDes.Fire_Meth
            Me.fireResistanceCb.Items.Clear()
            ' Periods come from method 1, the value forced just above.
            Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).FireResistancePeriodList
            Me.fireResistanceCb.DisplayMember = "DisplayValue"
            Me.fireResistanceCb.ValueMember = "Value"
            Me.fireResistanceCb.DataBind()
        Else
            ' The default case binds the shared defaults list directly, with every method
            ' available.
            Me.fireDesignMethodCb.DataSource = reinft.FireDesignDefaults.FireDesignMethodList
            Me.fireDesignMethodCb.DisplayMember = "DisplayValue"
            Me.fireDesignMethodCb.ValueMember = "Value"
            Me.fireDesignMethodCb.DataBind()
            Me.fireResistanceCb.Items.Clear()
            If reinft.DisplayValue = "Fibre" Then
                ' Fibre reinforcement is forced to method 2 under Eurocode or AS/NZS and method 1
                ' otherwise; IIf returns Object, so the result is converted on assignment to
                ' Fire_Meth.
                ProjectManager.Project.Design.FireDes.Fire_Meth = IIf(ProjectManager.CurrentDesignCode.IsECOrASNZS, 2, 1)
            End If
            Me.fireDesignMethodCb.Value = ProjectManager.Project.Design.FireDes.Fire_Meth

            Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod(ProjectManager.Project.Design.FireDes.Fire_Meth).FireResistancePeriodList
            Me.fireResistanceCb.DisplayMember = "DisplayValue"
            Me.fireResistanceCb.ValueMember = "Value"
            Me.fireResistanceCb.DataBind()
        End If

        ' Reads Fire_Meth through the design field rather than ProjectManager.Project.Design. A
        ' number that differs from the default and is no larger than the method count keeps its
        ' own period list. Any other number, the default included, goes to the Else branch below.
        ' For example, with three methods and default 1, a stored 2 stays and a stored 5 is reset.
        If design.FireDes.Fire_Meth <> reinft.FireDesignDefaults.DefaultFireDesignMethod AndAlso design.FireDes.Fire_Meth <= reinft.FireDesignDefaults.FireDesignMethodList.Count Then

            ' The BS5950 profile case repeats the choice of the Simple period list from above and
            ' also selects its default period.
            If Not IsNothing(sheetingProfileCbx.SelectedItem) AndAlso (sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 210" OrElse
                    sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 100" OrElse sheetingProfileCbx.SelectedItem.DisplayText = "MelneNia 225") AndAlso ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                Me.fireResistanceCb.Items.Clear()
                Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod("Simple").FireResistancePeriodList
                Me.fireResistanceCb.DisplayMember = "DisplayValue"
                Me.fireResistanceCb.ValueMember = "Value"
                Me.fireResistanceCb.DataBind()
                Me.fireResistanceCb.Value = reinft.GetFireDesignMethod("Simple").DefaultFireResistancePeriod
            Else

                ' Binds the period list for the stored method and selects that method's default
                ' period; DisplayMember and ValueMember stay as set earlier.
                Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod(design.FireDes.Fire_Meth).FireResistancePeriodList
                Me.fireResistanceCb.Value = reinft.GetFireDesignMethod(design.FireDes.Fire_Meth).DefaultFireResistancePeriod
            End If


        Else
            ' Resets to the reinforcement's default method and default period, writing the method
            ' number to both design and the project and selecting it in the method combo.
            Me.fireResistanceCb.DataSource = reinft.GetFireDesignMethod(reinft.FireDesignDefaults.DefaultFireDesignMethod).FireResistancePeriodList
            Me.fireResistanceCb.Value = reinft.GetFireDesignMethod(reinft.FireDesignDefaults.DefaultFireDesignMethod).DefaultFireResistancePeriod

            design.FireDes.Fire_Meth = reinft.FireDesignDefaults.DefaultFireDesignMethod
            ProjectManager.Project.Design.FireDes.Fire_Meth = reinft.FireDesignDefaults.DefaultFireDesignMethod
            Me.fireDesignMethodCb.Value = ProjectManager.Project.Design.FireDes.Fire_Meth

        End If

    End Sub

    ''' <summary>
    ''' Loads the psi factors for the selected imposed load category from the default Eurocode or
    ''' AS/NZS code data, shows them in the three psi boxes, stores them on the design and
    ''' recalculates the concrete's Slab_alpha.
    ''' </summary>
    Private Sub updatePSIValues()

        Dim PSICat As PSICategory

        ' Under any other code name PSICat is never assigned and stays Nothing, so the method
        ' returns at the check below without touching the boxes.
        If ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
            PSICat = ProjectManager.DefaultEurocodeCodeData.PSI.GetCategory(design.PSI.Imposed_Category)
        ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
            PSICat = ProjectManager.DefaultASNZSCodeData.PSI.GetCategory(design.PSI.Imposed_Category)
        End If

        ' Also covers GetCategory finding no entry for the stored category.
        If PSICat Is Nothing Then
            Exit Sub
        End If
        ' Text is set from the numeric values, so the boxes show the default string form of each
        ' number.
        Me.psiL1Txt.Text = PSICat.Europsf_psi0
        Me.psiL2Txt.Text = PSICat.Europsf_psi1
        Me.psiL3Txt.Text = PSICat.Europsf_psi2

        design.PSI.Europsf_psi0 = PSICat.Europsf_psi0
        design.PSI.Europsf_psi1 = PSICat.Europsf_psi1
        design.PSI.Europsf_psi2 = PSICat.Europsf_psi2
        Dim g1 As Single = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_S
        Dim g2 As Single = ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha_L

        ' A weighted mix of the two alpha values with psi1 as the weight on the long-term one:
        ' with psi1 = 0.5, Slab_alpha_S = 6 and Slab_alpha_L = 18, Slab_alpha = 0.5 × 18 + 0.5 × 6
        ' = 12. psi1 = 0 gives Slab_alpha_S and psi1 = 1 gives Slab_alpha_L.
        ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha = PSICat.Europsf_psi1 * (g2) + (1 - PSICat.Europsf_psi1) * g1

    End Sub

    ''' <summary>
    ''' While the list is open, hovering an item shows the hint for that item's text (taken from the
    ''' hovered element's context), before it is chosen.
    ''' </summary>
    Private Sub fireDesignMethodCb_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles fireDesignMethodCb.MouseEnterElement
        If fireDesignMethodCb.DroppedDown Then
            ShowFireDesignMethodMsg(e.Element.GetContext.ToString)
        End If
    End Sub

    ''' <summary>
    ''' The resistance hint depends only on the fire method, so hovering any period shows the same
    ''' text.
    ''' </summary>
    Private Sub fireResistanceCb_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles fireResistanceCb.MouseEnterElement
        If fireResistanceCb.DroppedDown Then
            ShowFireResistanceMsg(fireDesignMethodCb.Text, ProjectManager.CurrentDesignCode.Name)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the fire method combo: the hovered element's context string is passed as the
    ''' method text.
    ''' </summary>
    Private Sub shearDesignMethodCb_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles shearDesignMethodCb.MouseEnterElement
        If shearDesignMethodCb.DroppedDown Then
            ShowShearDesignMethodMsg(e.Element.GetContext.ToString)
        End If
    End Sub

#End Region


#Region "Leave Events"

    ''' <summary>
    ''' Handles focus leaving a numeric text box and, when the box holds only "." or nothing, shows
    ''' a prompt and sends focus back. Whitespace or any other text passes. Any exception, a failed
    ''' cast of sender included, is caught and ignored.
    ''' </summary>
    Private Sub TxtBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles proportionLiveLoadTxt.Leave, constructionStage1Txt.Leave, constructionStage2Txt.Leave, totalLoad1Txt.Leave, totalLoad2Txt.Leave,
                  constructionStageNp1Txt.Leave, constructionStageNp2Txt.Leave, partialFireTxt.Leave, partialDeadLoadTxt.Leave,
              partialImposedLoadTxt.Leave, partialSuperLoadTxt.Leave, partialFrequencyTxt.Leave, imposedLoad1Txt.Leave, imposedLoad2Txt.Leave,
          psiL1Txt.Leave, psiL2Txt.Leave, psiL3Txt.Leave

        Try
            Dim TxtBox As Global.Infragistics.Win.UltraWinEditors.UltraTextEditor = sender
            ' Stops nested prompts when focus changes during the message box or the Focus call
            ' fire Leave again.
            If _promptingForValue Then Exit Sub
            If TxtBox.Text = "." Or TxtBox.Text = "" Then
                ' The flag is set before MsgBox, and the Finally clears it even if showing the box
                ' or refocusing throws.
                _promptingForValue = True
                Try
                    MsgBox("Please enter a value for this field")
                    TxtBox.Focus()
                Finally
                    _promptingForValue = False
                End Try
            Else

                Exit Sub
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
