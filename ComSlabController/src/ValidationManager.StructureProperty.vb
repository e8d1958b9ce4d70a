' Validates one named property of the project's composite-slab structure and keeps
' MessageManager.StructureErrorList in step with the current values. ValidateStructure first drops
' the message already recorded under propName. It then picks a branch by exact string match on
' propName, and that branch does one of three things. It may test the value against a wide hard
' range (adding an Error) and then a narrower typical range (adding a Warning). It may re-run the
' method for other properties that depend on this one. Or it may hand off to helpers such as
' checkMeshAreaLimits, checkMeshCoverLimits, validateSlabDepth and ValidateDesign. Several typical
' ranges depend on the design-code string in Job_Props and on Slab_Type, and the bar-position
' limit depends on the deck name.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports ComSlabRes


Partial Public Module ValidationManager


#Region "StructurePage"

    ''' <summary>
    ''' propName is compared with = against fixed names, so the match is exact and case-sensitive.
    ''' An unlisted name only clears its old message and adds nothing. Nested calls use their own
    ''' names, so each one removes and rebuilds only its own property's message and leaves the
    ''' caller's message alone.
    ''' </summary>
    Public Sub ValidateStructure(ByVal propName As String)

        ' temp holds the lower typical bound and max the upper bound for whichever property is
        ' being checked. Both start at 0.0 and are assigned only inside the branches that use
        ' them.
        Dim temp As Double = 0.0
        Dim max As Double = 0.0

        Dim [structure] As LorvaraStructure = ProjectManager.Project.ComdeckStructure
        ' props and currentProject_Attr are two references to the same Job_Props object. Its
        ' curProject_iCode string ("Eurocode", "AS/NZS 2327", "BS5950") selects the typical ranges
        ' further down.
        Dim props As JopProperties = ProjectManager.Project.Job_Props
        Dim currentProject_Attr As JopProperties = ProjectManager.Project.Job_Props

        ' The lookup happens before anything else, so the stale message for this property can be
        ' removed. Nothing is removed if no message is found.
        Dim err As ErrorMessage = MessageManager.GetMessage(MessageManager.StructureErrorList, propName)

        ' Changes made so AS/NZS follow same behaviour as EC
        If [structure].Sheeting.Deck_EqName = "MelneNia 225" Then
            ' This writes to the project, not just to the messages, and it runs on every call
            ' whatever propName is. Any validation of a MelneNia 225 deck under EC or AS/NZS resets
            ' ConcreteSpanType to 0.
            If ProjectManager.CurrentDesignCode.IsECOrASNZS Then
                [structure].Span.ConcreteSpanType = 0
            End If
        End If

        ' remove existing error if any
        If Not err Is Nothing Then
            ' Each branch below adds at most one message for propName. Because the old one is
            ' removed first, a value that is corrected back into range leaves no message behind.
            MessageManager.StructureErrorList.Remove(err)
        End If

        ' A deck change affects the slab-depth checks and the Bar_yr upper limit, which is keyed
        ' to Deck_EqName, so both are re-run. Deck_Name itself never gets a message of its own.
        If propName = "Deck_Name" Then
            ValidateStructure("Slab_h")
            ValidateStructure("Bar_yr")
        ElseIf propName = "Span_type" Then
            ' Changing the span type only re-runs the mesh area check.
            ValidateStructure("Mesh_area")
        ElseIf propName = "Span1" Then

            ' Two tiers apply. Outside 0 to 99 is an Error, and inside that but outside 1 to 6.5
            ' is a Warning. For example, 120 gives the "exceed 99" error, 7.2 gives the warning,
            ' and 1.0, 3.0 or 6.5 give nothing. validateLoadsLocation runs afterwards whatever the
            ' outcome.
            If [structure].Span.Span1 < 0.0 OrElse [structure].Span.Span1 > 99.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                ' Only one side can be out of range, so this picks the matching description for
                ' the error.
                If [structure].Span.Span1 < 0.0 Then
                    error_msg.Description = "Span length should not be less than 0."
                ElseIf [structure].Span.Span1 > 99.0 Then
                    error_msg.Description = "Span length should not exceed 99."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Span.Span1 < 1.0 OrElse [structure].Span.Span1 > 6.5 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The Span length is not within the typical range of 1 to 6.5 (m). Would you like to proceed?"
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

            ' trigger properties change
            validateLoadsLocation()

        ElseIf propName = "Span2" Then

            ' Span2 gets the same two-tier check with the same limits and wording as Span1. No
            ' load-location revalidation follows it.
            If [structure].Span.Span2 < 0.0 OrElse [structure].Span.Span2 > 99.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Span.Span2 < 0.0 Then
                    error_msg.Description = "Span length should not be less than 0."
                ElseIf [structure].Span.Span2 > 99.0 Then
                    error_msg.Description = "Span length should not exceed 99."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Span.Span2 < 1.0 OrElse [structure].Span.Span2 > 6.5 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The Span length is not within the typical range of 1 to 6.5 (m). Would you like to proceed?"
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "SupWidth" Then

            ' An Error is added below 100 or above 9999. The Warning branch is reached only for
            ' widths above 500 up to 9999. For example, 50 gives an error, 600 a warning, and 300
            ' nothing.
            If [structure].Span.SupWidth < 100.0 OrElse [structure].Span.SupWidth > 9999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Span.SupWidth < 100.0 Then
                    error_msg.Description = "Support width should not be less than 100."
                ElseIf [structure].Span.SupWidth > 9999.0 Then
                    error_msg.Description = "Support width should not exceed 9999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Span.SupWidth < 100.0 OrElse [structure].Span.SupWidth > 500.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The Support width is not within the typical range of 100 to 500 (mm). Would you like to proceed?"
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Deck_Prop" Then
            ' Changing the prop setting only re-runs the mesh area check.
            ValidateStructure("Mesh_area")

        ElseIf propName = "PropWidth" Then

            ' The hard range is 50 to 999 and the typical range 50 to 250. For example, 40 gives
            ' an error, 300 a warning, and 200 nothing.
            If [structure].Span.PropWidth < 50.0 OrElse [structure].Span.PropWidth > 999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Span.PropWidth < 50.0 Then
                    error_msg.Description = "Prop width should not be less than 50."
                ElseIf [structure].Span.PropWidth > 999.0 Then
                    error_msg.Description = "Prop width should not exceed 999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Span.PropWidth < 50.0 OrElse [structure].Span.PropWidth > 250.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The Prop width is not within the typical range of 50 to 250 (mm). Would you like to proceed?"
                error_msg.Source = "Span"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Slab_h" Then

            ' Only upper limits are tested here. 1200 gives an error and 400 a warning.
            ' validateSlabDepth is called only when the depth is 350 or less, so its checks are
            ' skipped whenever this branch has already added a message.
            If [structure].Concrete.Slab_h > 999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName
                error_msg.Description = "Slab depth should not exceed 999"
                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Concrete.Slab_h > 350.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The slab depth is greater than the maximum typical (350 mm). Would you like to proceed?"
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)

            Else
                validateSlabDepth()
            End If

            ' These three follow-up checks run after every Slab_h branch, whichever tier applied.
            ' Each nested call handles its own property name, so the Slab_h message just added
            ' stays in the list.
            ValidateStructure("Mesh_area")
            ValidateStructure("Mesh_cover")
            ValidateDesign("Fire_Prd")

        ElseIf propName = "Slab_Type" Then
            ' A change of concrete type only re-runs the fire-period check in ValidateDesign. The
            ' wet and dry densities and the modular ratio keep their existing messages until they
            ' are validated again.
            ValidateDesign("Fire_Prd")
        ElseIf propName = "Slab_alpha" Then

            ' The upper typical modular ratio is 15 for Slab_Type 0 and 18 for any other type. The
            ' lower typical bound is fixed at 7.
            If [structure].Concrete.Slab_Type = 0 Then
                max = 15.0
            Else
                max = 18.0
            End If

            ' For example, with Slab_Type 1 a ratio of 20 gives the warning "7 to 18", a ratio of
            ' 60 gives the error, and 12 gives nothing.
            If [structure].Concrete.Slab_alpha < 0.0 OrElse [structure].Concrete.Slab_alpha > 50.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Concrete.Slab_alpha < 0.0 Then
                    error_msg.Description = "Modular ratio should not be less than 0."
                ElseIf [structure].Concrete.Slab_alpha > 50.0 Then
                    error_msg.Description = "Modular ratio should not exceed 50."
                End If

                MessageManager.StructureErrorList.Add(error_msg)
            ElseIf [structure].Concrete.Slab_alpha < 7.0 OrElse [structure].Concrete.Slab_alpha > max Then
                'No warning for Modular ratio (under Structure tab) for localization
                If Not ( _
                        MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.LORVARAComslab _
                        AndAlso ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327") Then
                    ' The warning is left out only when the client is LORVARAComslab and the
                    ' design code name is exactly "AS/NZS 2327". The hard-range error above still
                    ' applies in that case.
                    Dim error_msg As New ErrorMessage
                    error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                    error_msg.Description = "The Modular ratio is not within the typical range of 7 to " + max.ToString + ". Would you like to proceed?"
                    error_msg.Source = "Concrete"
                    error_msg.Img = MessageManager.warningImg
                    error_msg.PropertyName = propName
                    MessageManager.StructureErrorList.Add(error_msg)
                End If
            End If

        ElseIf propName = "Slab_rhoW" Then

            ' The lower typical wet density is 2300 for Slab_Type 0. For other types it is 1800
            ' under BS5950 and 1850 otherwise.
            If [structure].Concrete.Slab_Type = 0 Then
                temp = 2300.0
            Else
                If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                    temp = 1800.0
                Else
                    temp = 1850.0
                End If
            End If


            ' The upper typical bound comes from the pair of code string and Slab_Type, with six
            ' explicit combinations.
            If (props.curProject_iCode = "Eurocode" And [structure].Concrete.Slab_Type = 0) Then
                max = 2650
            ElseIf (props.curProject_iCode = "Eurocode" And [structure].Concrete.Slab_Type = 1) Then
                max = 2150
            ElseIf (props.curProject_iCode = "AS/NZS 2327" And [structure].Concrete.Slab_Type = 0) Then
                max = 2650
            ElseIf (props.curProject_iCode = "AS/NZS 2327" And [structure].Concrete.Slab_Type = 1) Then
                max = 2150
            ElseIf (props.curProject_iCode = "BS5950" And [structure].Concrete.Slab_Type = 0) Then
                max = 2550
            ElseIf (props.curProject_iCode = "BS5950" And [structure].Concrete.Slab_Type = 1) Then
                max = 2050
            End If


            ' For example, under Eurocode with Slab_Type 0, 2700 gives the warning "2300 to 2650",
            ' while 10000 gives the "exceed 9999" error.
            If [structure].Concrete.Slab_rhoW < 0.0 OrElse [structure].Concrete.Slab_rhoW > 9999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Concrete.Slab_rhoW < 0.0 Then
                    error_msg.Description = "Wet density should not be less than 0."
                ElseIf [structure].Concrete.Slab_rhoW > 9999.0 Then
                    error_msg.Description = "Wet density should not exceed 9999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Concrete.Slab_rhoW < temp OrElse [structure].Concrete.Slab_rhoW > max Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                ' The concrete name in the text comes from the configured concrete defaults for
                ' this Slab_Type, shown in lower case, so the wording follows that list rather
                ' than fixed text.
                error_msg.Description = "The wet density is not within the typical range for " & ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete([structure].Concrete.Slab_Type).DisplayValue.ToLower() & " concrete of " + temp.ToString + " to " + max.ToString + " (kg/m³). Would you like to proceed?"
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Slab_rhoD" Then

            ' The lower typical dry density depends only on Slab_Type (2200 or 1750), not on the
            ' design code as the wet density does.
            If [structure].Concrete.Slab_Type = 0 Then
                temp = 2200.0
            Else
                temp = 1750.0
            End If

            If (props.curProject_iCode = "Eurocode" And [structure].Concrete.Slab_Type = 0) Then
                max = 2450
            ElseIf (props.curProject_iCode = "Eurocode" And [structure].Concrete.Slab_Type = 1) Then
                max = 2000
            ElseIf (props.curProject_iCode = "AS/NZS 2327" And [structure].Concrete.Slab_Type = 0) Then
                max = 2450
            ElseIf (props.curProject_iCode = "AS/NZS 2327" And [structure].Concrete.Slab_Type = 1) Then
                max = 2000
            ElseIf (props.curProject_iCode = "BS5950" And [structure].Concrete.Slab_Type = 0) Then
                max = 2400
            ElseIf (props.curProject_iCode = "BS5950" And [structure].Concrete.Slab_Type = 1) Then
                max = 1900
            End If

            ' For example, under BS5950 with Slab_Type 1 the typical range is 1750 to 1900. A
            ' value of 1950 gives the warning and 10000 gives the error.
            If [structure].Concrete.Slab_rhoD < 0.0 OrElse [structure].Concrete.Slab_rhoD > 9999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Concrete.Slab_rhoD < 0.0 Then
                    error_msg.Description = "Dry density should not be less than 0."
                ElseIf [structure].Concrete.Slab_rhoD > 9999.0 Then
                    error_msg.Description = "Dry density should not exceed 9999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Concrete.Slab_rhoD < temp OrElse [structure].Concrete.Slab_rhoD > max Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The dry density is not within the typical range for " & ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete([structure].Concrete.Slab_Type).DisplayValue.ToLower() & " concrete of " + temp.ToString + " to " + max.ToString + " (kg/m³). Would you like to proceed?"
                error_msg.Source = "Concrete"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Stud_dia" Then
            ' The stud diameter has no limits of its own here. It re-runs the Slab_h check and,
            ' through it, the mesh area, mesh cover and fire-period checks.
            ValidateStructure("Slab_h")

        ElseIf propName = "Mesh_cover" Then
            ' All mesh cover limits are handled in checkMeshCoverLimits.
            checkMeshCoverLimits()

        ElseIf propName = "Mesh_layer" Then
            ' Both the layer setting and the mesh type affect area and cover, so both checks are
            ' re-run.
            ValidateStructure("Mesh_area")
            ValidateStructure("Mesh_cover")

        ElseIf propName = "Mesh_type" Then
            ValidateStructure("Mesh_cover")
            ValidateStructure("Mesh_area")

        ElseIf propName = "Mesh_area" Then
            ' All mesh area limits are handled in checkMeshAreaLimits, which several branches
            ' above reach through nested calls.
            checkMeshAreaLimits()

        ElseIf propName = "Mesh_py" Then

            ' The typical mesh yield range is 350 to 550 under Eurocode and 250 to 500 under any
            ' other code string.
            If currentProject_Attr.curProject_iCode = "Eurocode" Then
                max = 550.0
                temp = 350.0
            Else
                max = 500.0
                temp = 250.0
            End If

            ' The hard range of 0 to 999 is the same for every design code. For example, outside
            ' Eurocode 520 gives the warning, while 1000 gives the error.
            If [structure].MeshOrFiber.Mesh_py < 0.0 OrElse [structure].MeshOrFiber.Mesh_py > 999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Mesh or Fiber"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].MeshOrFiber.Mesh_py < 0.0 Then
                    error_msg.Description = "Mesh yield should not be less than 0."
                ElseIf [structure].MeshOrFiber.Mesh_py > 999.0 Then
                    error_msg.Description = "Mesh yield should not exceed 999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].MeshOrFiber.Mesh_py < temp OrElse [structure].MeshOrFiber.Mesh_py > max Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The mesh yield stress is not within the typical range of " & temp.ToString & " to " & max.ToString & " (kN/m²). Would you like to proceed?"
                error_msg.Source = "Mesh or Fiber"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Bar_py" Then

            If currentProject_Attr.curProject_iCode = "Eurocode" Then
                max = 550.0
                ' Under Eurocode the lower typical bound for bar yield comes from
                ' MelneNiaResourcesManager rather than a fixed value. The upper bound stays 550.
                temp = MelneNiaResourcesManager.MinBar_py
            Else
                max = 500.0
                temp = 250.0
            End If

            ' For example, outside Eurocode 260 passes, 510 gives the warning "250 to 500", and a
            ' negative value gives the error.
            If [structure].Bar.Bar_py < 0.0 OrElse [structure].Bar.Bar_py > 999.0 Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString
                error_msg.Source = "Bar"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName

                If [structure].Bar.Bar_py < 0.0 Then
                    error_msg.Description = "Reinforcement yield should not be less than 0."
                ElseIf [structure].Bar.Bar_py > 999.0 Then
                    error_msg.Description = "Reinforcement yield should not exceed 999."
                End If

                MessageManager.StructureErrorList.Add(error_msg)

            ElseIf [structure].Bar.Bar_py < temp OrElse [structure].Bar.Bar_py > max Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Warning.ToString
                error_msg.Description = "The reinforcement yield stress is not within the typical range of " & temp.ToString & " to " & max.ToString & " (N/mm²). Would you like to proceed?"
                error_msg.Source = "Bar"
                error_msg.Img = MessageManager.warningImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        ElseIf propName = "Bar_yr" Then
            Dim limit As Double = 25.0

            ' The upper limit for bar position equals the deck's nominal profile number. For
            ' example, with MelneNia 60, Bar_yr must be within 25 to 60.
            If [structure].Sheeting.Deck_EqName = "MelneNia 48" Then
                max = 48
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 51+" OrElse [structure].Sheeting.Deck_EqName = "MelneNia 51" Then
                max = 51
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 60" Then
                max = 60
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 80" Then
                max = 80
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 100" Then
                max = 100
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 210" Then
                max = 210
            ElseIf [structure].Sheeting.Deck_EqName = "MelneNia 225" Then
                max = 225
            End If

            ' Bar position has only the Error tier, with a fixed lower limit of 25. For example,
            ' with MelneNia 51+ a value of 55 gives the "exceed 51" error and 20 gives the "less
            ' than 25" error.
            If [structure].Bar.Bar_yr < 25.0 OrElse [structure].Bar.Bar_yr > max Then
                Dim error_msg As New ErrorMessage
                error_msg.Type = ErrorMessage.ErrorType.Error.ToString

                If [structure].Bar.Bar_yr < 25.0 Then
                    error_msg.Description = "Distance between the underside of the composite slab and the centre of the bar should not be less than 25."
                Else
                    ' The message reports the deck-specific max that was just chosen, for example
                    ' "should not exceed 80" for MelneNia 80.
                    error_msg.Description = "Distance between the underside of the composite slab and the centre of the bar should not exceed " + max.ToString + " ."
                End If
                ' Source, Img and PropertyName are set after the description here, but they hold
                ' the same kinds of values as in the other error branches.
                error_msg.Source = "Bar"
                error_msg.Img = MessageManager.errorImg
                error_msg.PropertyName = propName
                MessageManager.StructureErrorList.Add(error_msg)
            End If

        End If
    End Sub

#End Region

End Module
