' Keeps the slab input fields of StructureControl in step with structureData and supplies hover
' help for them. Three ValueChanged handlers parse the concrete, mesh and bar text editors into
' the matching structureData members. They then raise ClearResult and, under set conditions,
' RepaintCrossSection, so listeners drop stale results and redraw. Text_KeyPress filters
' keystrokes for the numeric editors so those parses mostly see digits and points.
' ControlsMouseEnter and the profile handlers build an HTML help string from the sender, its
' selected text, the project design code and deck or slab type, and raise showMessage with it,
' either directly or through a show…Msg helper. The help depends on state read at the moment of
' the event, so it follows the current project code and structureData without a separate refresh.
Imports System.Windows.Forms
Imports ComSlabController
Imports ComSlabRes

Partial Public Class StructureControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region
#Region "Concrete Controls Event Handlers"


    ''' <summary>
    ''' Shared handler for the four concrete editors. The sender is compared by reference to pick
    ''' which Concrete member receives the parsed number, so a new editor needs its own branch here
    ''' as well as being attached to this handler.
    ''' </summary>
    Private Sub concreteSlabDepthTxt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txtEditor As Infragistics.Win.UltraWinEditors.UltraTextEditor

        ' The cast assumes the sender is an UltraTextEditor; a sender of any other type would
        ' throw InvalidCastException here.
        txtEditor = CType(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)
        ' A lone decimal point is the usual first keystroke of a value such as .5. Parsing it
        ' would fail and store 0, so the handler keeps the previous value and raises nothing until
        ' a digit follows.
        If txtEditor.Text = "." Then Exit Sub

        With structureData.Concrete
            If txtEditor Is concreteDryDensityTxt Then
                ' Double.TryParse writes 0 into the target when the text does not parse. For
                ' example, emptying the box stores 0 rather than keeping the old number. Value is
                ' converted to a string for the call.
                Double.TryParse(concreteDryDensityTxt.Value, .Slab_rhoD)
            ElseIf txtEditor Is concreteModularRatioTxt Then
                Double.TryParse(concreteModularRatioTxt.Value, .Slab_alpha)
            ElseIf txtEditor Is concreteSlabDepthTxt Then
                Double.TryParse(concreteSlabDepthTxt.Value, .Slab_h)
            ElseIf txtEditor Is concreteWetDensitytxt Then
                Double.TryParse(concreteWetDensitytxt.Value, .Slab_rhoW)
            End If
        End With 'structureData.Concrete

        ' Runs on every accepted edit of any of the four concrete editors, after the Concrete
        ' member has been updated.
        UpdateASNZSEcm()

        ' Every concrete edit clears results and then repaints unconditionally, unlike the mesh
        ' and bar handlers, which repaint only in some cases.
        RaiseEvent ClearResult()
        RaiseEvent RepaintCrossSection()

    End Sub

#End Region
#Region "Mesh / Fiber + Bar Control Event Handlers"

    ''' <summary>
    ''' Handles the mesh cover and mesh yield editors, storing into MeshOrFiber. The same lone-point
    ''' and cast rules as the concrete handler apply.
    ''' </summary>
    Private Sub meshYieldTxt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim txtEditor As Infragistics.Win.UltraWinEditors.UltraTextEditor

        txtEditor = CType(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)
        If txtEditor.Text = "." Then Exit Sub

        With structureData.MeshOrFiber
            If txtEditor Is meshCoverTxt Then
                Double.TryParse(meshCoverTxt.Value, .Mesh_cover)
            ElseIf txtEditor Is meshYieldTxt Then
                Double.TryParse(meshYieldTxt.Value, .Mesh_py)
            End If
        End With 'structureData.MeshOrFiber

        ' Every accepted mesh edit invalidates the results, but only a cover edit can trigger a
        ' redraw.
        RaiseEvent ClearResult()
        ' The redraw needs cover strictly above zero. Typing 0, or leaving text that fails to
        ' parse and is stored as 0, clears results without repainting, and yield edits never
        ' repaint. And evaluates both operands, which only reads values here.
        If txtEditor Is meshCoverTxt And structureData.MeshOrFiber.Mesh_cover > 0 Then RaiseEvent RepaintCrossSection()


    End Sub

    ''' <summary>
    ''' Same pattern as the mesh handler for the two bar editors, storing into Bar_yr and Bar_py.
    ''' </summary>
    Private Sub barYieldTxt_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtEditor As Infragistics.Win.UltraWinEditors.UltraTextEditor

        txtEditor = CType(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)
        If txtEditor.Text = "." Then Exit Sub

        With structureData.Bar
            If txtEditor Is barAxisDistTxt Then
                Double.TryParse(barAxisDistTxt.Value, .Bar_yr)
            ElseIf txtEditor Is barYieldTxt Then
                Double.TryParse(barYieldTxt.Value, .Bar_py)
            End If
        End With 'structureData.Bar


        RaiseEvent ClearResult()
        ' Unlike mesh cover, axis distance also repaints at zero. An entry of 0, or unparseable
        ' text stored as 0, passes the >= 0 test and redraws; a yield edit never does.
        If txtEditor Is barAxisDistTxt And structureData.Bar.Bar_yr >= 0 Then RaiseEvent RepaintCrossSection()

    End Sub

#End Region

    ''' <summary>
    ''' One KeyPress filter shared by every numeric editor in its Handles clause, including the span
    ''' and stud boxes that this file does not parse. Setting Handled suppresses the key, so only
    ''' digits, Backspace and the decimal point reach the editor; minus signs, letters and commas
    ''' are dropped. Each key is checked on its own, not the resulting text, so a second point can
    ''' still be typed, and such text then fails TryParse and stores 0.
    ''' </summary>
    Private Sub Text_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles concreteDryDensityTxt.KeyPress, concreteModularRatioTxt.KeyPress, concreteSlabDepthTxt.KeyPress, concreteWetDensitytxt.KeyPress, meshCoverTxt.KeyPress, meshYieldTxt.KeyPress, barAxisDistTxt.KeyPress, barYieldTxt.KeyPress, spanLength1Txt.KeyPress, spanLength2txt.KeyPress, spanPropWidthTxt.KeyPress, spanSupportWidthTxt.KeyPress, StudNoPerRibTxt.KeyPress, txtConcreteShortModularRatio.KeyPress
        If Not Char.IsDigit(e.KeyChar) Then
            If e.KeyChar <> ControlChars.Back And e.KeyChar <> "."c Then
                e.Handled = True

            End If
        End If
    End Sub


    ''' <summary>
    ''' Raised on focus and hover, and for most combos also on selection change, so the help follows
    ''' keyboard and pointer movement and refreshes when a choice changes. The sender is matched by
    ''' reference in one If chain. Branches that call a show…Msg helper exit early because the
    ''' helper raises showMessage itself; every other branch falls through to the single raise at
    ''' the end.
    ''' </summary>
    Private Sub ControlsMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles barAxisDistTxt.Enter, barAxisDistTxt.MouseEnter, _
                                                                                                barDiaCbx.Enter, barDiaCbx.MouseEnter, barDiaCbx.SelectionChanged, _
                                                                                                barYieldTxt.Enter, barYieldTxt.MouseEnter, _
                                                                                                fiberDosageCbx.Enter, fiberDosageCbx.MouseEnter, fiberDosageCbx.SelectionChanged, _
                                                                                                meshOrFiberCbx.Enter, meshOrFiberCbx.MouseEnter, meshOrFiberCbx.SelectionChanged, _
                                                                                                meshLayerCbx.Enter, meshLayerCbx.MouseEnter, meshLayerCbx.SelectionChanged, _
                                                                                                meshCoverTxt.Enter, meshCoverTxt.MouseEnter, _
                                                                                                meshYieldTxt.Enter, meshYieldTxt.MouseEnter, _
                                                                                                meshTypeCbx.Enter, meshTypeCbx.MouseEnter, meshTypeCbx.SelectionChanged, _
                                                                                                StudNoPerRibTxt.Enter, StudNoPerRibTxt.MouseEnter, _
                                                                                                studsAccountCbx.Enter, studsAccountCbx.MouseEnter, studsAccountCbx.SelectionChanged, _
                                                                                                studsDiaCbx.Enter, studsDiaCbx.MouseEnter, studsDiaCbx.SelectionChanged, _
                                                                                                concreteDryDensityTxt.Enter, concreteDryDensityTxt.MouseEnter, _
                                                                                                concreteTypeCbx.MouseEnter, concreteTypeCbx.AfterCloseUp, _
                                                                                                concreteWetDensitytxt.Enter, concreteWetDensitytxt.MouseEnter, _
                                                                                                concreteGradeCbx.Enter, concreteGradeCbx.MouseEnter, concreteGradeCbx.SelectionChanged, _
                                                                                                concreteModularRatioTxt.Enter, concreteModularRatioTxt.MouseEnter, _
                                                                                                concreteSlabDepthTxt.Enter, concreteSlabDepthTxt.MouseEnter, _
                                                                                                spanProppingCbx.Enter, spanProppingCbx.MouseEnter, spanProppingCbx.SelectionChanged, _
                                                                                                spanPropWidthTxt.Enter, spanPropWidthTxt.MouseEnter, _
                                                                                                spanLength2txt.Enter, spanLength2txt.MouseEnter, _
                                                                                                spanLength1Txt.Enter, spanLength1Txt.MouseEnter, _
                                                                                                spanTypeCbx.Enter, spanTypeCbx.MouseEnter, spanTypeCbx.SelectionChanged, _
                                                                                                spanSupportWidthTxt.Enter, spanSupportWidthTxt.MouseEnter, _
                                                                                                concreteSpanTypeCbx.MouseEnter, _
                                                                                                txtConcreteShortModularRatio.Enter, txtConcreteShortModularRatio.MouseEnter

        ' mssg holds the full HTML sent to listeners, and sidebar holds the bullet lines placed
        ' under a heading. When no sub-case matches, sidebar stays empty and only the heading is
        ' shown.
        Dim mssg As String = ""
        Dim sidebar As String = ""
        ' The span type branch also changes control state. Any value other than Double re-enables
        ' the propping combo and prop width box, while Double hands over to NoPropping_Scenario.
        ' Because this also runs on hover, pointing at the combo reapplies that state.
        If sender Is spanTypeCbx Then
            showSpanTypeMsg(spanTypeCbx.Text)
            If spanTypeCbx.Text <> "Double" Then
                spanProppingCbx.Enabled = True
                spanPropWidthTxt.Enabled = True
            Else
                NoPropping_Scenario()
            End If
            Exit Sub

        ElseIf sender Is spanLength1Txt Then
            mssg = "<b><font size='4'>Span length 1:</font></b><br/>• The distance between centres of permanent supports, span 1.<br/>• For multiple spans adjacent spans should differ by no more than 15%."

        ElseIf sender Is spanLength2txt Then
            mssg = "<b><font size='4'>Span length 2:</font></b><br/>• The distance between centres of permanent supports, span 2.<br/>"

        ElseIf sender Is spanProppingCbx Then
            showPropingMsg(spanProppingCbx.Text)
            Exit Sub
        ElseIf sender Is spanPropWidthTxt Then
            mssg = "<b><font size='4'>Prop width:</font></b><br/>• The width of the temporary prop(s).<br/>• Typically between 50 mm and 250 mm."

        ElseIf sender Is spanSupportWidthTxt Then
            mssg = "<b><font size='4'>Support width:</font></b><br/>• Width of permanent supports.<br/>• Typically between 100 mm and 500 mm."

        ElseIf sender Is concreteGradeCbx Then
            ' The client check comes first. Under the alternative client value, a project code
            ' other than the three listed leaves sidebar empty. For other clients, BS5950 gives
            ' cube strength and every other code, including unknown ones, gives cylinder strength.
            If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.Prilevex Then
                ' This branch reads the code from the project's job properties, while several
                ' branches below use CurrentDesignCode.Name; the two sources are consulted
                ' independently.
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    sidebar = "• Concrete Cylinder Strength/Cube Strength"
                ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then
                    sidebar = "• Concrete Cylinder Strength/Cube Strength"
                ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then
                    sidebar = "• Concrete Cylinder Strength"
                End If
            Else
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    sidebar = "• Concrete cube strength"
                Else
                    sidebar = "• Concrete cylinder strength"
                End If
            End If
            mssg = "<b><font size='4'>Concrete grade:</font></b><br/>" + sidebar

        ElseIf sender Is concreteTypeCbx Then
            ' The concrete type combo is attached only through MouseEnter and AfterCloseUp, so
            ' this help appears on hover and again once its dropdown closes.
            ShowConcreteTypeMsg(concreteTypeCbx.Text)
            Exit Sub
        ElseIf sender Is concreteSpanTypeCbx Then
            showConcreteSpanTypeMsg(concreteSpanTypeCbx.Text)
            Exit Sub
        ElseIf sender Is concreteSlabDepthTxt Then
            ' The suggested depth range depends on the deck currently chosen in
            ' structureData.Sheeting. Each recognised name sets its own lower bound, from 115 mm
            ' up to 295 mm, with a common 350 mm upper bound, and two names share one range. An
            ' unrecognised deck name gives the heading alone.
            If structureData.Sheeting.Deck_EqName = "MelneNia 225" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 295 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 46" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 115 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 51+" OrElse structureData.Sheeting.Deck_EqName = "MelneNia 51" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 121 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 60" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 130 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 80" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 150 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 100" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 170 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia 210" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 280 mm and 350 mm"
            ElseIf structureData.Sheeting.Deck_EqName = "MelneNia SR" Then
                sidebar = "• Overall depth of concrete slab<br/>• Typically between 120 mm and 350 mm"
            End If
            mssg = "<b><font size='4'>Slab depth:</font></b><br/>" + sidebar
        ElseIf sender Is concreteModularRatioTxt Then
            mssg = "<b><font size='4'>Modular ratio:</font></b><br/>• Ratio of elastic modulus of steel to concrete, modified for creep and shrinkage."
            ' For AS/NZS 2327 the heading is replaced rather than extended, since that code also
            ' has the separate short-term ratio editor handled below.
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                mssg = "<b><font size='4'>Long modular ratio:</font></b><br/>• The composite long term modular ratio."
            End If
        ElseIf sender Is txtConcreteShortModularRatio Then
            mssg = "<b><font size='4'>Short modular ratio:</font></b><br/>• The composite short term modular ratio."
        ElseIf sender Is concreteDryDensityTxt Then
            ' The text depends on both the project code and Slab_Type. Only values 0 and 1 are
            ' covered, with 0 selecting the heavier range: BS5950 with 0 gives 2200–2400 kg/m³,
            ' and with 1 gives 1750–1900 kg/m³. Any other pairing leaves the heading alone.
            If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the composite decking <br/>• Typically between 2200 kg/m³ and 2400 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the composite decking<br/>• Typically between 1750 kg/m³ and 1900 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 2200 kg/m³ and 2450 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 1750 kg/m³ and 2000 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 2200 kg/m³ and 2450 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 1750 kg/m³ and 2000 kg/m³"
            End If
            mssg = "<b><font size='4'>Dry density:</font></b><br/>" + sidebar
        ElseIf sender Is concreteWetDensitytxt Then
            ' Uses the same code and Slab_Type pairing as dry density. Each wet range sits above
            ' the matching dry one; for example, Eurocode with Slab_Type 0 shows 2300–2650 kg/m³
            ' against a dry 2200–2450 kg/m³.
            If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 2300 kg/m³ and 2550 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 1800 kg/m³ and 2050 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 2300 kg/m³ and 2650 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 1850 kg/m³ and 2150 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" AndAlso structureData.Concrete.Slab_Type = 0 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 2300 kg/m³ and 2650 kg/m³"
            ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" AndAlso structureData.Concrete.Slab_Type = 1 Then
                sidebar = "• Used in the design of the profiled decking <br/>• Typically between 1850 kg/m³ and 2150 kg/m³"
            End If
            mssg = "<b><font size='4'>Wet density:</font></b><br/>" + sidebar
        ElseIf sender Is barYieldTxt Then
            ' Under the alternative client value both code branches carry identical text, so the
            ' code makes no difference there. Otherwise BS5950 suggests 460 N/mm² and every other
            ' code 500 N/mm².
            If MelneNiaResourcesManager.Client = SciMelneNiaUIClient.Prilevex Then
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    sidebar = "• Default value of 300 N/mm² is widely available <br/>• Grade 500 N/mm² may be required for best results <br/>• Check availability of available grades from bar supplier"
                Else
                    sidebar = "• Default value of 300 N/mm² is widely available <br/>• Grade 500 N/mm² may be required for best results <br/>• Check availability of available grades from bar supplier"
                End If
            Else
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    sidebar = "• Default value of 460 N/mm² is widely available <br/>• Check availability of alternative grades with bar supplier"
                Else
                    sidebar = "• Default value of 500 N/mm² is widely available <br/>• Check availability of alternative grades with bar supplier"
                End If
            End If
            mssg = "<b><font size='4'>Bar yield stress:</font></b><br/>" + sidebar
        ElseIf sender Is barAxisDistTxt Then
            mssg = "<b><font size='4'>Axis distance:</font></b><br/>• The distance between the underside of the composite slab and the centre of the bar.<br/>• Minimum of 25 mm, maximum of the profile height."
        ElseIf sender Is barDiaCbx Then
            mssg = "<b><font size='4'>Bar reinforcement:</font></b><br/>• Where Fire Engineering method is specified, the cross-section will be checked for the selected bar diameter"
        ElseIf sender Is studsAccountCbx Then
            showStudsAccountMsg(studsAccountCbx.Text)
            Exit Sub
        ElseIf sender Is studsDiaCbx Then
            mssg = "<b><font size='4'>Studs:</font></b><br/>• Standard 19 mm shear stud diameter used for thru’deck welding method.<br/>• Recommended for general situations."
        ElseIf sender Is StudNoPerRibTxt Then
            mssg = "<b><font size='4'>Number of studs per rib:</font></b><br/>"
            ' For any code other than BS5950 the heading is discarded as well, so an empty message
            ' is raised rather than a bare heading.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                mssg += "• In accordance with BS5950 only one shear connector per rib is permitted for the enhancement of longitudinal shear capacity"
            Else
                mssg = ""
            End If
        ElseIf sender Is meshOrFiberCbx Then
            showMeshOrFibreMsg(meshOrFiberCbx.Text)
            Exit Sub
        ElseIf sender Is meshTypeCbx Then
            mssg = "<b><font size='4'>Mesh type:</font></b><br/>"

            ' Each of the three recognised design codes appends its own guidance, read here from
            ' CurrentDesignCode.Name; any other code leaves only the heading.
            If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                mssg += "• The cross-section will be checked based on the selected mesh.<br/>• Continuous slabs should be provided with reinforcement over the supports not less than 0.1% of the gross cross-section of the concrete.<br/>• Where there are point or line loads transverse reinforcement should be provided with an area not less than 0.2% of the concrete section above the ribs.<br/>• EN 1993 recommends greater reinforcement areas over supports (up to 0.4% of concrete section above ribs) which allows for concentrated loads and visually exposed locations. Link to <a href=""http://publications.example/Home/GenerateResourceView?ResourceID=30001"">Technical publication P300 pg30! </a>"
            ElseIf ProjectManager.CurrentDesignCode.Name = "Eurocode" Then
                mssg += "• Continuous slabs will be provided with reinforcement area not less than 0.2% of the cross-section of the concrete above the ribs, increased to 0.4% for propped construction, refer clause 9.8.1 (2) of BS EN 1994-1-1." + "<br/>" + "• Where there are point or line loads additional transverse reinforcement may be required. Refer clause 9.4.3 (6) of BS EN 1994-1-1." + "<br/>" + "• For visually exposed locations additional reinforcement is recommended. This should be specified manually."
            ElseIf ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then
                mssg += "• Continuous slabs will be provided with reinforcement area not less than 0.2% of the cross-section of the concrete above the ribs, increased to 0.4% for propped construction." + "<br/>" + "• Where there are point or line loads additional transverse reinforcement may be required." + "<br/>" + "• For visually exposed locations additional reinforcement is recommended. This should be specified manually."
            End If
        ElseIf sender Is meshCoverTxt Then
            mssg = "<b><font size='4'>Mesh cover:</font></b><br/>• Distance between the mesh and the top of the slab<br/>• Typically between 15 mm and 45 mm"
        ElseIf sender Is meshYieldTxt Then

            ' Unlike bar yield, this ignores the client value and depends only on whether the
            ' project code is BS5950.
            If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                sidebar = "• Default value of 460 N/mm² is widely available<br/>• Check availability of alternative grades with mesh supplier"
            Else
                sidebar = "• Default value of 500 N/mm² is widely available<br/>• Check availability of alternative grades with mesh supplier"

            End If
            mssg = "<b><font size='4'>Mesh yield stress:</font></b><br/>" + sidebar
        ElseIf sender Is meshLayerCbx Then
            ' The same single recommendation is shown whatever layer option is currently selected.
            sidebar = "• Single layer is recommended, if possible"
            mssg = "<b><font size='4'>Mesh layer:</font></b><br/>" + sidebar
        ElseIf sender Is fiberDosageCbx Then
            showDosageMsg(fiberDosageCbx.Text)
            Exit Sub
        End If

        ' Reached by every branch that did not exit early. mssg may be empty, in which case
        ' listeners receive an empty string.
        RaiseEvent showMessage(mssg)

    End Sub

    ''' <summary>
    ''' Any text other than exactly No, including an empty selection, shows the enhancement wording.
    ''' </summary>
    Private Sub showStudsAccountMsg(ByVal text As String)
        Dim info As String = "<b><font size='4'>Account for studs:</font></b><br/>"
        If text = "No" Then
            info += "• Conservatively does not take enhancement of longitudinal shear capacity due to through-deck shear connectors into account"
        Else
            info += "• Provides an enhancement to the longitudinal shear capacity from the through deck shear connectors"
        End If
        RaiseEvent showMessage(info)
    End Sub


    ''' <summary>
    ''' Only dosages 25 and 35 have text. Any other value blanks the whole message, heading
    ''' included, so an empty string is raised.
    ''' </summary>
    Private Sub showDosageMsg(ByVal text As String)

        Dim info As String = "<b><font size='4'>Fibre dosage:</font></b><br/>"
        If fiberDosageCbx.Text = "25" Then
            info += "Minimum dosage of Novomesh steel fibres."

        ElseIf fiberDosageCbx.Text = "35" Then
            info += "Maximum dosage of Novomesh steel fibres."
        Else
            info = ""
        End If

        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' Text other than Mesh or Fibre keeps the heading, unlike the dosage helper, which blanks it.
    ''' </summary>
    Private Sub showMeshOrFibreMsg(ByVal text As String)
        Dim info As String = "<b><font size='4'>Reinforcement type:</font></b><br/>"
        If text = "Mesh" Then
            info += "Traditional mesh-reinforced composite floor."

        ElseIf text = "Fibre" Then
            info += "FibreFlor mesh-free composite flooring system utilising a combination of high performance steel fibres and polypropylene micro-synthetic fibres."

        End If


        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' Matches the two exact combo captions; any other text leaves only the heading.
    ''' </summary>
    Private Sub ShowConcreteTypeMsg(ByVal text As String)
        Dim info As String = "<b><font size='4'>Concrete Type:</font></b><br/>"
        If text = "Normal Weight" Then
            info += "Normal weight concrete typically used throughout the UK"

        ElseIf text = "Light Weight" Then
            info += "Light weight concrete – superior insulation for fire means reduced slab depths to achieve required fire rating."

        End If


        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' Uses a styled span for its heading rather than the font tag used by most other messages.
    ''' Text other than the three span types yields the heading alone.
    ''' </summary>
    Private Sub showSpanTypeMsg(ByVal text As String)
        Dim info As String = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Span type:</span><br/>"
        If text = "Single" Then
            info += "• Deck is analysed as simply supported at the construction and normal stages."
        ElseIf text = "Double" Then
            info += "• Deck is taken to comprise two spans at the construction stage, equal or unequal to suit input criteria.<br/>• For unequal spans the longer span is analysed at the normal stage."
        ElseIf text = "Multi-Span" Then
            info += "• Deck is analysed as the internal bay of three or more equal continuouus spans at the construction stage." + "<br/>"
        End If
        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' Shares the span-styled heading of the span type helper. Single, End and Internal differ in
    ''' how many supports count for mesh continuity at the fire limit state: none, one and both.
    ''' </summary>
    Private Sub showConcreteSpanTypeMsg(ByVal text As String)
        Dim info As String = "<span style='font-family:Tahoma;font-size:10pt;font-weight:bold'>Concrete span type:</span><br/>"
        If text = "Single" Then
            info += "• The concrete slab is assumed to be discontinuous over both supports at the normal stage and Fire Limit State."
        ElseIf text = "End" Then
            info += "• Mesh continuity over one support is taken into account at the Fire Limit State." + "<br/>" + "• Mesh continuity is not taken into account at ULS for the normal stage."
        ElseIf text = "Internal" Then
            info += "• Mesh continuity over both supports is taken into account at the Fire Limit State." + "<br/>" + "• Mesh continuity is not taken into account at ULS for the normal stage."
        End If

        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' Only No Props and 1 Prop are tested. Every other text, including an empty selection, falls
    ''' through to the two-prop description.
    ''' </summary>
    Private Sub showPropingMsg(ByVal text As String)
        Dim info As String = "<b><font size='4'>Number of props:</font></b><br/>"
        If text = "No Props" Then
            info += "• The deck is un-propped during the construction condition."
        ElseIf text = "1 Prop" Then
            info += "• The deck is supported by a single central prop during the construction stage."
        Else
            info += "• The deck is supported by two props dividing the span into thirds during the construction stage."
        End If

        RaiseEvent showMessage(info)
    End Sub

    ''' <summary>
    ''' The profile combo uses its own handler rather than ControlsMouseEnter, and shows help on
    ''' focus and hover but not on selection change.
    ''' </summary>
    Private Sub ProfileCbMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles sheetingProfileCbx.Enter, sheetingProfileCbx.MouseEnter
        showProfeTypeMessage(sheetingProfileCbx.Text)
    End Sub

    Private Sub showProfeTypeMessage(ByVal text As String)

        Dim info As String = "<b><font size='4'>Profile type:</font></b><br/>"
        If text = "MelneNia 46" Then
            ' IIf evaluates both string arguments before choosing one; the client value decides
            ' which description this profile receives.
            info += IIf(MelneNiaResourcesManager.Client = SciMelneNiaUIClient.Prilevex, "Shallow re-entrant profile", "Trapezoidal profile")
        ElseIf text = "MelneNia 51+" Or text = "MelneNia 51" Or text = "Holorib" Or text = "MelneNia SR" Then
            info += "Re-entrant profile"
        ElseIf text = "MelneNia 60" Or text = "MelneNia E60" Or text = "Ribdeck S60" Or text = "Ribdeck E60" Then
            info += "Trapezoidal profile"
        ElseIf text = "MelneNia 80" Or text = "Ribdeck 80" Then
            info += "Trapezoidal profile"
        ElseIf text = "MelneNia 100" Then
            info += "Trapeziodal profile"
        ElseIf text = "MelneNia 210" Then
            info += "Deep profile used for slim floor construction"
        ElseIf text = "MelneNia 225" Then
            info += "Deep profile used for slim floor construction"
        End If

        RaiseEvent showMessage(info)
    End Sub


    ''' <summary>
    ''' Despite its name, this runs only when the thickness selection changes, not on hover or
    ''' focus.
    ''' </summary>
    Private Sub ProfileThkCbMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles sheetingThkCbx.SelectionChanged
        showProfileThkMsg(sheetingThkCbx.Text)

    End Sub

    Private Sub showProfileThkMsg(ByVal text As String)
        Dim info As String = "<b><font size='4'>Profile Thickness:</font></b><br/>"
        ' These are exact string comparisons with the combo text, so a caption written as 0.90 or
        ' 1.20 would not match and would blank the message.
        If text = "0.75" Then
            info += "This gauge is only available in New Zealand."
        ElseIf text = "0.9" Then
            info += "The thinnest gauge available in the UK."
        ElseIf text = "1.2" Then
            info += "The thickest gauge available."
        Else
            info = ""
        End If
        ' Applied after the thickness branches, so under AS/NZS 2327 the message is always empty,
        ' whatever thickness is chosen.
        If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" Then info = ""
        RaiseEvent showMessage(info)
    End Sub


    Private Sub showAutoModularRatioChkMsg(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles autoModularRatioChk.MouseEnter

    End Sub


End Class
