' Checks the composite slab inputs held in ProjectManager.Project.ComdeckStructure against hard
' limits and typical ranges, and records each problem as an ErrorMessage in
' MessageManager.StructureErrorList. The inputs are span, support and prop widths, slab depth,
' modular ratio, densities, mesh and bar yield, bar position and fire rules. Most checks follow
' one pattern: a value outside its hard range gives an Error, and a value inside the hard range
' but outside its typical range gives a Warning that asks whether to proceed. Some limits depend
' on the client from MelneNiaResourcesManager.Client, the design code, the deck name and the
' concrete type. Two locals, minValue and maxValue, are reassigned for each group of checks, so
' each group must set them before it compares.
Imports ComSlabRes
Imports LORVARA.RPU.Client

Partial Public Module ValidationManager

    ''' <summary>
    ''' Runs every structure rule in a fixed order and only appends to
    ''' MessageManager.StructureErrorList, so messages appear in the order the checks run. A field
    ''' gets at most one message from a given check, because the warning test sits inside the branch
    ''' where the hard range passed. Source groups a message by input panel, and PropertyName names
    ''' the field it concerns.
    ''' </summary>
    Private Sub ValidateStructure()
        ' Reused in turn as the typical upper limit for the modular ratio, wet density, dry
        ' density, mesh yield, bar yield and bar distance checks. Each group assigns it before
        ' reading it.
        Dim maxValue As Double = 0.0 'Upper limit of the range being checked
        ' Reused in the same way as the typical lower limit for the density and yield checks. The
        ' modular ratio and bar distance checks use fixed lower bounds and do not read it.
        Dim minValue As Double = 0.0 'Lower limit of the range being checked
        ' The description branches of the error checks read their values through this local, while
        ' the range tests read ProjectManager.Project.ComdeckStructure directly.
        Dim lorvaraStructure As LorvaraStructure = ProjectManager.Project.ComdeckStructure


        ' Hard range for the first span is greater than 0 and at most 99. Within it a warning
        ' fires outside 1 to 6.5. For example, 0.5 or 7 gives the warning, and 100 gives the error
        ' "should not exceed 99".
        If ProjectManager.Project.ComdeckStructure.Span.Span1 > 0 AndAlso ProjectManager.Project.ComdeckStructure.Span.Span1 <= 99 Then

            ' Both sides can be true here, since the outer test allows values between 0 and 1 and
            ' between 6.5 and 99.
            If ProjectManager.Project.ComdeckStructure.Span.Span1 < 1 OrElse ProjectManager.Project.ComdeckStructure.Span.Span1 > 6.5 Then

                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The Span length is not within the typical range of 1 to 6.5 (m). Would you like to proceed?"
                errorMsg.Source = "Span"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "Span1"
                MessageManager.StructureErrorList.Add(errorMsg)

            End If

        Else

            ' Only reached when Span1 is not positive or is above 99. The inner If chooses which
            ' of the two texts to show.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Span"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Span1"
            If lorvaraStructure.Span.Span1 <= 0 Then
                errorMsg.Description = "Span length 1 should be greater than 0."
            ElseIf lorvaraStructure.Span.Span1 > 99 Then
                errorMsg.Description = "Span length should not exceed 99."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)

        End If

        ' The second span is only checked for a Double span type. For any other span type, Span2
        ' is ignored whatever it holds.
        If ProjectManager.Project.ComdeckStructure.Span.SpanType = ComSlabRes.LorvaraSpanTypes.Double Then

            ' Same rule as Span1: an error outside greater than 0 to 99, and a warning outside 1
            ' to 6.5. Messages carry PropertyName "Span2" so they point at the second span field.
            If ProjectManager.Project.ComdeckStructure.Span.Span2 > 0 AndAlso ProjectManager.Project.ComdeckStructure.Span.Span2 <= 99 Then

                If ProjectManager.Project.ComdeckStructure.Span.Span2 < 1 OrElse ProjectManager.Project.ComdeckStructure.Span.Span2 > 6.5 Then

                    Dim errorMsg As New ErrorMessage
                    errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                    errorMsg.Description = "The Span length is not within the typical range of 1 to 6.5 (m). Would you like to proceed?"
                    errorMsg.Source = "Span"
                    errorMsg.Img = MessageManager.warningImg
                    errorMsg.PropertyName = "Span2"
                    MessageManager.StructureErrorList.Add(errorMsg)

                End If

            Else

                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMsg.Source = "Span"
                errorMsg.Img = MessageManager.errorImg
                errorMsg.PropertyName = "Span2"
                If lorvaraStructure.Span.Span2 <= 0 Then
                    errorMsg.Description = "Span length 2 should be greater than 0."
                ElseIf lorvaraStructure.Span.Span2 > 99 Then
                    errorMsg.Description = "Span length should not exceed 99."
                End If

                MessageManager.StructureErrorList.Add(errorMsg)

            End If

        End If

        ' Hard range for the support width is 100 to 9999 inclusive. Within it, only widths above
        ' 500 produce the typical range warning, for example 600 mm.
        If ProjectManager.Project.ComdeckStructure.Span.SupWidth >= 100 AndAlso ProjectManager.Project.ComdeckStructure.Span.SupWidth <= 9999 Then

            If ProjectManager.Project.ComdeckStructure.Span.SupWidth < 100 OrElse ProjectManager.Project.ComdeckStructure.Span.SupWidth > 500 Then

                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The Support width is not within the typical range of 100 to 500 (mm). Would you like to proceed?"
                errorMsg.Source = "Span"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "SupWidth"
                MessageManager.StructureErrorList.Add(errorMsg)

            End If

        Else
            ' Widths under 100 get the longer message, which explains the limit as twice the 50 mm
            ' end bearing. Widths above 9999 get the plain upper limit text.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Span"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "SupWidth"
            If lorvaraStructure.Span.SupWidth < 100 Then
                errorMsg.Description = "Support width should not be less than 100 mm. The minimum support width is " &
                    "restricted to 100 mm due to 50 mm end bearing limit of the deck on the steel support on either side."

            ElseIf lorvaraStructure.Span.SupWidth > 9999 Then
                errorMsg.Description = "Support width should not exceed 9999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        End If

        ' Hard range for the prop width is 50 to 999 inclusive. Within it, only widths above 250
        ' produce the typical range warning, for example 300 mm.
        If ProjectManager.Project.ComdeckStructure.Span.PropWidth >= 50 AndAlso ProjectManager.Project.ComdeckStructure.Span.PropWidth <= 999 Then

            If ProjectManager.Project.ComdeckStructure.Span.PropWidth < 50 OrElse ProjectManager.Project.ComdeckStructure.Span.PropWidth > 250 Then

                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The Prop width is not within the typical range of 50 to 250 (mm). Would you like to proceed?"
                errorMsg.Source = "Span"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "PropWidth"
                MessageManager.StructureErrorList.Add(errorMsg)

            End If

        Else
            ' Prop widths under 50 or above 999 end here with an Error under the "Span" source.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Span"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "PropWidth"
            If lorvaraStructure.Span.PropWidth < 50 Then
                errorMsg.Description = "Prop width should not be less than 50."
            ElseIf lorvaraStructure.Span.PropWidth > 999 Then
                errorMsg.Description = "Prop width should not exceed 999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)

        End If

        ' The order of this chain decides which single slab depth message appears. For the GenCom
        ' client the deck limits (400 for MelneNia 210, 300 otherwise) come first, so a 1200 mm
        ' slab reports that limit rather than the 999 one. For GenCom with MelneNia 210, a depth
        ' between 351 and 400 passes the first two branches and gets the 350 typical warning. The
        ' minimum depth check in the Else only runs when no upper limit or warning fired.
        If MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.GenCom AndAlso
            ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" AndAlso
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_h > 400 Then 'If slab depth is greater than 400mm
            ' Hard upper limit for GenCom on the MelneNia 210 deck. It is an Error, and no minimum
            ' depth check runs for this slab.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_h"
            errorMsg.Description = "The slab depth is greater than the maximum allowable (400 mm)."
            MessageManager.StructureErrorList.Add(errorMsg)
        ElseIf MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.GenCom AndAlso
            ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName <> "MelneNia 210" AndAlso
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_h > 300 Then 'If slab depth is greater than 300mm
            ' Any GenCom deck other than MelneNia 210 is capped at 300 mm. A GenCom slab of 350 mm
            ' on MelneNia 80 stops here with the 300 mm error.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_h"
            errorMsg.Description = "The slab depth is greater than the maximum allowable (300 mm)."
            MessageManager.StructureErrorList.Add(errorMsg)
        ElseIf ProjectManager.Project.ComdeckStructure.Concrete.Slab_h > 999 Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_h"
            errorMsg.Description = "Slab depth should not exceed 999"
            MessageManager.StructureErrorList.Add(errorMsg)
        ElseIf ProjectManager.Project.ComdeckStructure.Concrete.Slab_h > 350 Then

            ' This is a Warning rather than an Error. Because the chain ends here, a slab that
            ' gets this warning is not checked against the deck minimum.
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMsg.Description = "The slab depth is greater than the maximum typical (350 mm)."
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.warningImg
            errorMsg.PropertyName = "Slab_h"
            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            ' A value of -1 means "no minimum". It stays -1 for any deck name not listed below,
            ' and for MelneNia 100, 210 and 225 when a stud diameter is set, so those cases are
            ' never checked against a minimum.
            Dim minimumSlabDepth As Single = -1
            ' Stud_dia is compared with Nothing, which in Visual Basic is the default value of its
            ' type. A default value counts as "no studs" and gives the lower minimum.
            If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 46" Then
                ' The code is read from Job_Props.curProject_iCode. Any code other than "BS5950"
                ' takes the second branch, with the higher studded minimum.
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    ' A Stud_dia other than Nothing raises the minimum depth. For example, MelneNia
                    ' 46 needs 110 under BS5950 and 115 under other codes, against 96 without
                    ' studs.
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 110
                    Else
                        minimumSlabDepth = 96
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 115
                    Else
                        minimumSlabDepth = 96
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51+" Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51" Then
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 110
                    Else
                        minimumSlabDepth = 101
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 115
                    Else
                        minimumSlabDepth = 101
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia SR" Then
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 110
                    Else
                        minimumSlabDepth = 105
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 115
                    Else
                        minimumSlabDepth = 105
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 60" Then
                ' MelneNia 60 needs 110 under BS5950 whether or not studs are set. Only other
                ' codes with studs raise it to 115.
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 110
                    Else
                        minimumSlabDepth = 110
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 115
                    Else
                        minimumSlabDepth = 110
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 80" Then
                ' MelneNia 80 needs 130 without studs, rising to 135 under BS5950 or 140 under
                ' other codes when studs are set.
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 135
                    Else
                        minimumSlabDepth = 130
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = 140
                    Else
                        minimumSlabDepth = 130
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 100" Then
                ' Without studs, MelneNia 100 needs 150 mm under every code.
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 150
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 150
                    End If
                End If

            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" Then
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 260
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 260
                    End If
                End If
            ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
                If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 275
                    End If
                Else
                    If ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> Nothing Then
                        minimumSlabDepth = -1
                    Else
                        minimumSlabDepth = 275
                    End If
                End If
            End If
            ' Skips the check when no minimum applies. A MelneNia 80 slab of 125 mm with studs
            ' under Eurocode fails against 140.
            If minimumSlabDepth <> -1 And
                ProjectManager.Project.ComdeckStructure.Concrete.Slab_h < minimumSlabDepth Then
                'Check the minimum slab depth limit
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMsg.Source = "Concrete"
                errorMsg.Img = MessageManager.errorImg
                errorMsg.PropertyName = "Slab_h"
                ' The message shows the minimum as a whole number, for example "Slab depth should
                ' not be less than 140".
                errorMsg.Description = "Slab depth should not be less than " & minimumSlabDepth.ToString()
                MessageManager.StructureErrorList.Add(errorMsg)
            End If

        End If

        ' The typical upper modular ratio is 15 for Normal concrete and 18 for every other
        ' Slab_Type. The lower typical bound of 7 is fixed in the check below.
        If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 15
        Else
            maxValue = 18
        End If

        ' This rule applies to every client except GenCom. A simply supported slab with the Mesh +
        ' Deck fire method under Eurocode or AS/NZS 2327 is an Error. The code name comes from
        ' ProjectManager.CurrentDesignCode.Name, not from Job_Props.curProject_iCode.
        If MelneNiaResourcesManager.Client <> LorvaraMelneNiaUIClient.GenCom Then
            If ProjectManager.Project.ComdeckStructure.Span.ConcreteSpanType = LorvaraSlabSpanTypes.Simple AndAlso
                ProjectManager.Project.Design.FireDes.Fire_Meth = LorvaraFireMTs.MeshAndDeck AndAlso
                (ProjectManager.CurrentDesignCode.Name = "Eurocode" Or ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327") Then
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMsg.Source = "Concrete"
                errorMsg.Img = MessageManager.errorImg
                errorMsg.PropertyName = "Slab_Continuity"
                errorMsg.Description = "The Mesh + Deck Method requires mesh reinforcement to be continuous " &
                    "over at least one support, please modify the concrete slab span arrangement or change the fire " &
                    "design method to Bar Method"
                MessageManager.StructureErrorList.Add(errorMsg)
            End If
        End If

        ' Hard range for the modular ratio is 0 to 50 inclusive. Outside it an Error is raised and
        ' the typical range test is skipped.
        If Not (ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha >= 0 AndAlso
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha <= 50) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_alpha"
            If lorvaraStructure.Concrete.Slab_alpha < 0 Then
                errorMsg.Description = "Modular ratio should not be less than 0."
            ElseIf lorvaraStructure.Concrete.Slab_alpha > 50 Then
                errorMsg.Description = "Modular ratio should not exceed 50."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            ' Typical range is 7 to maxValue. For example, a ratio of 16 with Normal concrete
            ' warns "7 to 15", while the same ratio with other concrete passes against 18.
            If Not (ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha >= 7 AndAlso
                ProjectManager.Project.ComdeckStructure.Concrete.Slab_alpha <= maxValue) Then
                ' Clients other than GenCom always get the warning when the ratio is outside the
                ' typical range.
                If Not (MelneNiaResourcesManager.Client = LorvaraMelneNiaUIClient.GenCom) Then
                    Dim errorMsg As New ErrorMessage
                    errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                    errorMsg.Description = "The Modular ratio is not " &
                        "within the typical range of 7 to " & maxValue.ToString() & ". Would you like to proceed?"
                    errorMsg.Source = "Concrete"
                    errorMsg.Img = MessageManager.warningImg
                    errorMsg.PropertyName = "Slab_alpha"
                    MessageManager.StructureErrorList.Add(errorMsg)
                Else
                    ' GenCom gets the same warning except under AS/NZS 2327, where a ratio outside
                    ' the typical range but within 0 to 50 gives no message. For example, GenCom
                    ' under AS/NZS 2327 with a ratio of 20 is accepted silently.
                    If Not (ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327") Then
                        Dim errorMsg As New ErrorMessage
                        errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                        errorMsg.Description = "The Modular ratio is not " &
                            "within the typical range of 7 to " & maxValue.ToString() & ". Would you like to proceed?"
                        errorMsg.Source = "Concrete"
                        errorMsg.Img = MessageManager.warningImg
                        errorMsg.PropertyName = "Slab_alpha"
                        MessageManager.StructureErrorList.Add(errorMsg)
                    End If

                End If
            End If
        End If


        ' Typical lower wet density is 2300 for Normal concrete. For other types it is 1800 under
        ' BS5950 and 1850 under any other code.
        If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            minValue = 2300
        Else
            If ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" Then
                minValue = 1800
            Else
                minValue = 1850
            End If
        End If

        ' Typical upper wet density depends on code and type: 2650 or 2150 for Eurocode and AS/NZS
        ' 2327, and 2550 or 2050 for BS5950 (Normal or Lightweight). For example, Lightweight
        ' under Eurocode gives 1850 to 2150, so a wet density of 2200 warns.
        If ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" And
               ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2650
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 2150
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" And
               ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2650
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 2150
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2550
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 2050
        End If

        ' Hard range for wet density is 0 to 9999 inclusive. Only values inside it go on to the
        ' typical range test.
        If Not (ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoW >= 0 AndAlso
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoW <= 9999) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_rhoW"
            If lorvaraStructure.Concrete.Slab_rhoW < 0 Then
                errorMsg.Description = "Wet density should not be less than 0."
            ElseIf lorvaraStructure.Concrete.Slab_rhoW > 9999 Then
                errorMsg.Description = "Wet density should not exceed 9999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            If (ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoW < minValue OrElse
                ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoW > maxValue) Then
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                ' The concrete name in the text comes from the defaults' display value for the
                ' current Slab_Type, shown in lower case. The limits are printed as plain numbers,
                ' for example "1850 to 2150".
                errorMsg.Description = "The wet density is not within the typical range for " & ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete(lorvaraStructure.Concrete.Slab_Type).DisplayValue.ToLower() & " concrete of " &
                    minValue.ToString() & " to " & maxValue.ToString() & " (kg/m³). Would you like to proceed?"
                errorMsg.Source = "Concrete"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "Slab_rhoW"
                MessageManager.StructureErrorList.Add(errorMsg)
            End If
        End If

        ' Typical lower dry density is 2200 for Normal concrete and 1750 otherwise, the same under
        ' every code.
        If ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            minValue = 2200
        Else
            minValue = 1750
        End If


        ' Typical upper dry density is 2450 or 2000 for Eurocode and AS/NZS 2327, and 2400 or 1900
        ' for BS5950. For example, Normal concrete under BS5950 with a dry density of 2450 warns
        ' "2200 to 2400".
        If ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" And
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2450
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 2000
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" And
             ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2450
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 2000
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Normal Then
            maxValue = 2400
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "BS5950" And
           ProjectManager.Project.ComdeckStructure.Concrete.Slab_Type = LorvaraConcTypes.Lightweight Then
            maxValue = 1900
        End If

        ' Hard range for dry density is 0 to 9999 inclusive. An Error here replaces the typical
        ' range warning.
        If Not (ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD >= 0 AndAlso
            ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD <= 9999) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Concrete"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Slab_rhoD"
            If lorvaraStructure.Concrete.Slab_rhoD < 0 Then
                errorMsg.Description = "Dry density should not be less than 0."
            ElseIf lorvaraStructure.Concrete.Slab_rhoD > 9999 Then
                errorMsg.Description = "Dry density should not exceed 9999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            If (ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD < minValue OrElse
                ProjectManager.Project.ComdeckStructure.Concrete.Slab_rhoD > maxValue) Then
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The dry density is not within the typical range for " & ProjectManager.Defaults.GeneralDefault.ConcreteDefaults.GetConcrete(lorvaraStructure.Concrete.Slab_Type).DisplayValue.ToLower() & " concrete of " &
                    minValue.ToString() & " to " & maxValue.ToString() & " (kg/m³). Would you like to proceed?"
                errorMsg.Source = "Concrete"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "Slab_rhoD"
                MessageManager.StructureErrorList.Add(errorMsg)
            End If
        End If

        ' The mesh cover and area checks run at this point. Any messages they add appear after the
        ' density messages and before the yield messages.
        checkMeshCoverLimits()
        checkMeshAreaLimits()

        ' Typical mesh yield is 350 to 550 under Eurocode and AS/NZS 2327, and 250 to 500 under
        ' any other curProject_iCode.
        If ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then
            maxValue = 550
            minValue = 350
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then
            maxValue = 550
            minValue = 350
        Else
            maxValue = 500
            minValue = 250
        End If


        ' Hard range for mesh yield is 0 to 999 inclusive, under the "Mesh or Fiber" source.
        If Not (ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_py >= 0 AndAlso
            ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_py <= 999) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Mesh or Fiber"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Mesh_py"
            If lorvaraStructure.MeshOrFiber.Mesh_py < 0 Then
                errorMsg.Description = "Mesh yield should not be less than 0."
            ElseIf lorvaraStructure.MeshOrFiber.Mesh_py > 999 Then
                errorMsg.Description = "Mesh yield should not exceed 999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            ' A mesh yield of 300 under Eurocode warns "350 to 550". The same value under BS5950
            ' passes against 250 to 500.
            If Not (ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_py >= minValue AndAlso
                ProjectManager.Project.ComdeckStructure.MeshOrFiber.Mesh_py <= maxValue) Then
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The mesh yield stress is not within the typical range of " & minValue.ToString() & " to " & maxValue.ToString() & " (kN/m²). Would you like to proceed?"
                errorMsg.Source = "Mesh or Fiber"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "Mesh_py"
                MessageManager.StructureErrorList.Add(errorMsg)
            End If
        End If

        ' Under Eurocode and AS/NZS 2327 the lower typical bound comes from
        ' MelneNiaResourcesManager.MinBar_py, not a fixed number. Other codes use 250 to 500.
        If ProjectManager.Project.Job_Props.curProject_iCode = "Eurocode" Then
            maxValue = 550
            ' Under these two codes the warning text prints whatever lower bound
            ' MelneNiaResourcesManager.MinBar_py supplies.
            minValue = MelneNiaResourcesManager.MinBar_py
        ElseIf ProjectManager.Project.Job_Props.curProject_iCode = "AS/NZS 2327" Then
            maxValue = 550
            minValue = MelneNiaResourcesManager.MinBar_py
        Else
            maxValue = 500
            minValue = 250
        End If

        ' Hard range for bar yield is 0 to 999 inclusive. Inside it, the typical range set just
        ' above decides whether a Warning is added.
        If Not (ProjectManager.Project.ComdeckStructure.Bar.Bar_py >= 0 AndAlso
            ProjectManager.Project.ComdeckStructure.Bar.Bar_py <= 999) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMsg.Source = "Bar"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Bar_py"
            If lorvaraStructure.Bar.Bar_py < 0 Then
                errorMsg.Description = "Reinforcement yield should not be less than 0."
            ElseIf lorvaraStructure.Bar.Bar_py > 999 Then
                errorMsg.Description = "Reinforcement yield should not exceed 999."
            End If

            MessageManager.StructureErrorList.Add(errorMsg)
        Else
            If Not (ProjectManager.Project.ComdeckStructure.Bar.Bar_py >= minValue AndAlso
                ProjectManager.Project.ComdeckStructure.Bar.Bar_py <= maxValue) Then
                Dim errorMsg As New ErrorMessage
                errorMsg.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMsg.Description = "The reinforcement yield stress is not within the typical range of " & minValue.ToString() & " to " & maxValue.ToString() & " (N/mm²). Would you like to proceed?"
                errorMsg.Source = "Bar"
                errorMsg.Img = MessageManager.warningImg
                errorMsg.PropertyName = "Bar_py"
                MessageManager.StructureErrorList.Add(errorMsg)
            End If
        End If

        'Max distance between the underside of the composite slab and centre of bar
        If ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 46" Then
            ' The upper limit is the deck height in the name, for example 80 for MelneNia 80, and
            ' 55 for MelneNia SR. The lower bound of 25 is fixed in the check below.
            maxValue = 46
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51+" Or ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51" Then
            maxValue = 51
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia SR" Then
            maxValue = 55
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 60" Then
            maxValue = 60
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 80" Then
            maxValue = 80
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 100" Then
            maxValue = 100
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210" Then
            maxValue = 210
        ElseIf ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225" Then
            maxValue = 225
        End If

        ' Bar distance has no warning tier, so any value outside 25 to maxValue is an Error. For
        ' example, a distance of 90 on MelneNia 80 reports "should not exceed 80 .".
        If Not (ProjectManager.Project.ComdeckStructure.Bar.Bar_yr >= 25 AndAlso
            ProjectManager.Project.ComdeckStructure.Bar.Bar_yr <= maxValue) Then
            Dim errorMsg As New ErrorMessage
            errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
            If lorvaraStructure.Bar.Bar_yr < 25 Then
                errorMsg.Description = "Distance between the underside of the composite slab and the centre of the bar should not be less than 25."
            Else
                ' Every failure that is not below 25 takes this branch. The upper limit is
                ' inserted from maxValue.
                errorMsg.Description = "Distance between the underside of the composite slab and the centre of the bar should not exceed " & maxValue.ToString() & " ."
            End If

            errorMsg.Source = "Bar"
            errorMsg.Img = MessageManager.errorImg
            errorMsg.PropertyName = "Bar_yr"
            MessageManager.StructureErrorList.Add(errorMsg)
        End If

        ' Any exception raised inside this block is caught and discarded, so the fibre fire check
        ' adds nothing when it throws. For example, if ProjectManager.CurrentProfile is not a
        ' BSProfile, CType fails and the check is skipped.
        Try
            ' Applies only to slabs with no bar (diameter 0) and reinforcement type Other. In that
            ' case the fire period must not exceed the profile's fire_prdmax.
            If CDbl(ProjectManager.Project.ComdeckStructure.Bar.Bar_dia) = 0 Then
                If ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType = LorvaraSlabReinF.Other Then
                    If ProjectManager.Project.Design.FireDes.Fire_Prd > CType(ProjectManager.CurrentProfile, BSProfile).fire_prdmax Then
                        Dim errorMsg As New ErrorMessage
                        errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                        errorMsg.Description = "Fire resistance period is greater than the maximum permitted for slabs only reinforced by fibre."
                        errorMsg.Source = "FireResistance"
                        errorMsg.Img = MessageManager.errorImg
                        errorMsg.PropertyName = "fire_prd"
                        MessageManager.StructureErrorList.Add(errorMsg)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        ' Under the codes that IsECOrASNZS accepts, the Bar Method with a bar diameter of 0 is an
        ' Error tied to the bar diameter field. This block is outside the Try, so anything CDbl
        ' throws here is not caught in this method.
        If CDbl(ProjectManager.Project.ComdeckStructure.Bar.Bar_dia) = 0 Then
            If ProjectManager.CurrentDesignCode.IsECOrASNZS Then
                If ProjectManager.Project.Design.FireDes.Fire_Meth = LorvaraFireMTs.BarMeth Then
                    Dim errorMsg As New ErrorMessage
                    errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                    errorMsg.Description = "Bar reinforcement is required for the Bar Method."
                    errorMsg.Source = "BarDiameter"
                    errorMsg.Img = MessageManager.errorImg
                    errorMsg.PropertyName = "bar_dia"
                    MessageManager.StructureErrorList.Add(errorMsg)
                End If
            End If
        End If

        ' This rule compares Slab_ReinFType with the number 1 and reads the code from
        ' CurrentDesignCode.Name. It adds an Error only when that value, a bar diameter of 0,
        ' "BS5950" and the Bar Method all hold together.
        If ProjectManager.Project.ComdeckStructure.MeshOrFiber.Slab_ReinFType = 1 Then
            If CDbl(ProjectManager.Project.ComdeckStructure.Bar.Bar_dia) = 0 Then
                If ProjectManager.CurrentDesignCode.Name = "BS5950" Then
                    If ProjectManager.Project.Design.FireDes.Fire_Meth = LorvaraFireMTs.BarMeth Then
                        Dim errorMsg As New ErrorMessage
                        errorMsg.Type = ErrorMessage.ErrorType.Error.ToString()
                        errorMsg.Description = "Bar reinforcement is required for the Fire Engineering Method."
                        errorMsg.Source = "BarDiameter"
                        errorMsg.Img = MessageManager.errorImg
                        errorMsg.PropertyName = "bar_dia"
                        MessageManager.StructureErrorList.Add(errorMsg)
                    End If
                End If
            End If
        End If

    End Sub

End Module
