Imports ComSlabController.Enums
Imports SCI.RPU.Client.ClientData
Imports ComSlabRes
Imports SCI.RPU.Client.Client_UIs

Partial Public Module ValidationManager

    ''' <summary>
    ''' Validates a single design property, chosen by its name, and updates DesignErrorList for that
    ''' property only. Out-of-range values become errors. In-range values that differ from the
    ''' recommended value become warnings.
    ''' </summary>
    Public Sub ValidateDesign(ByVal propName As String)
        Dim topRnf As Double = 0
        Dim btmRnf As Double = 0
        ' Every branch reads its value through curDesign, so a check sees the input as it stands
        ' when this method is called. ProjectManager.Project must not be Nothing here, which holds
        ' once newProject or a project load has run.
        Dim curDesign As LorvaraDesign = ProjectManager.Project.Design
        ' curProject_iCode holds the design code name. The dead, superimposed and imposed load
        ' factor branches add their recommendation warning only when this name is "BS5950".
        Dim curJopProps As JopProperties = ProjectManager.Project.Job_Props
        ' activeJopProps is read from the same Job_Props property and is consulted only by the
        ' Psf_Fire branch, where it gates the whole check.
        Dim activeJopProps As JopProperties = ProjectManager.Project.Job_Props
        ' Any earlier message for this property is removed before re-checking, so each edit
        ' replaces that message instead of adding another one. If none exists, nothing is removed.
        ' A property name that matches no branch below only clears its old message and adds
        ' nothing.
        Dim curError As ErrorMessage = MessageManager.GetMessage(MessageManager.DesignErrorList, propName)


        ' Only the entry that GetMessage returned is removed. Entries for other properties, and
        ' the structure, loading and general lists, keep their contents, so editing one input
        ' never clears another input's message.
        If (curError IsNot Nothing) Then
            MessageManager.DesignErrorList.Remove(curError)
        End If

        ' Each name is tested on its own in a single If/ElseIf chain, so at most one branch runs
        ' and a call adds at most one message. Callers must spell the name as it is tested, for
        ' example "Iload_Idl" next to "ILoad_IdlA".
        If (propName = "Fire_Pro") Then
            ' The range is inclusive: 0 and 100 are both accepted. Fire_Pro has no recommended
            ' value, so it only ever raises an error, never a warning.
            If ((curDesign.FireDes.Fire_Pro < 0) OrElse (curDesign.FireDes.Fire_Pro > 100)) Then
                ' The message is only created once the range test has failed. A value from 0 to
                ' 100 therefore leaves no Fire_Pro entry in the list at all.
                Dim nError As ErrorMessage = New ErrorMessage

                ' Only one bound can be broken at a time, so the description names that bound. For
                ' example, -5 gives the "less than 0" text and 120 gives the "exceed 100" text.
                If ((curDesign.FireDes.Fire_Pro < 0)) Then
                    nError.Description = "Proportion of live load should not be less than 0."
                ElseIf (curDesign.FireDes.Fire_Pro > 100) Then
                    nError.Description = "Proportion of live load should not exceed 100."
                End If

                ' Source is the group name stored with the message. The deflection branches use
                ' "Defliction limit", the load branches use "Partial load factors", and this
                ' branch uses "Fire design".
                nError.Source = "Fire design"
                ' PropertyName is set to the name this method was called with. That is the same
                ' name passed to GetMessage at the top of the next call for this property.
                nError.PropertyName = propName
                ' Out-of-range values are marked as errors and carry the error image. Departures
                ' from a recommendation are marked as warnings, which ask the user whether to
                ' proceed.
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                ' Entries of Error type in DesignErrorList are the kind that CanAnalyze in
                ' ProjectManager treats as blocking. Warnings are listed as well, but they do not
                ' stop an analysis.
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "Fire_Prd") Then
            ' Insulation thickness is validated elsewhere. Any old Fire_Prd message has already
            ' been removed above.
            checkInsulationThicknessLimits()
        ElseIf (propName = "ILoad_Cdl") Then
            ' The range test comes first, so an out-of-range value gets only an error and never
            ' the recommendation warning too. Bounds are inclusive: 0 and 999 are valid.
            ' Span-ratio limits use 0 to 999 and absolute limits use 0 to 99.
            If ((curDesign.DeflictionLimit.ILoad_Cdl < 0) OrElse (curDesign.DeflictionLimit.ILoad_Cdl > 999)) Then
                ' Example: ILoad_Cdl 1200 builds this error with the "should not exceed 999" text.
                ' ILoad_Cdl -3 gets the "less than 0" text. Both skip the warning test in the
                ' ElseIf below.
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_Cdl < 0)) Then
                    nError.Description = "Construction stage deflection limits (span/) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_Cdl > 999) Then
                    nError.Description = "Construction stage deflection limits (span/) should not exceed 999."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_Cdl <> 130) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Construction stage deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_CdlA") Then
            ' The absolute construction limit uses the narrower 0 to 99 range. For example, 100 is
            ' an error, while 99 is accepted and then compared with the recommended value of 30.
            If ((curDesign.DeflictionLimit.ILoad_CdlA < 0) OrElse (curDesign.DeflictionLimit.ILoad_CdlA > 99)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_CdlA < 0)) Then
                    nError.Description = "Construction stage deflection limits (absolute) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_CdlA > 99) Then
                    nError.Description = "Construction stage deflection limits (absolute) should not exceed 99."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)

            ElseIf (curDesign.DeflictionLimit.ILoad_CdlA <> 30) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Construction stage deflection limits (absolute). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "Iload_Idl") Then
            ' The imposed load span ratio shares the 0 to 999 range with the other span-ratio
            ' limits, but its recommended value is 350. For example, 360 is in range and gets a
            ' warning, while -1 is an error.
            If ((curDesign.DeflictionLimit.Iload_Idl < 0) OrElse (curDesign.DeflictionLimit.Iload_Idl > 999)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.Iload_Idl < 0)) Then
                    nError.Description = "Imposed load deflection limits (span/) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.Iload_Idl > 999) Then
                    nError.Description = "Imposed load deflection limits (span/) should not exceed 999."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.Iload_Idl <> 350) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Imposed load deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_IdlA") Then
            ' The absolute imposed load limit is checked against 0 to 99. Unlike the construction
            ' and total absolute limits, whose recommended value is 30, its recommended value is
            ' 20.
            If ((curDesign.DeflictionLimit.ILoad_IdlA < 0) OrElse (curDesign.DeflictionLimit.ILoad_IdlA > 99)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_IdlA < 0)) Then
                    nError.Description = "Imposed load  deflection limits (absolute) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_IdlA > 99) Then
                    nError.Description = "Imposed load deflection limits (absolute) should not exceed 99."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_IdlA <> 20) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Imposed load  deflection limits (absolute). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_Tdl") Then
            ' The total load span ratio is checked against 0 to 999, and the recommended value is
            ' 250. For example, 1000 is an error, 300 is a warning and 250 gives nothing.
            If ((curDesign.DeflictionLimit.ILoad_Tdl < 0) OrElse (curDesign.DeflictionLimit.ILoad_Tdl > 999)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_Tdl < 0)) Then
                    nError.Description = "Total load deflection limits (span/) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_Tdl > 999) Then
                    nError.Description = "Total load deflection limits (span/) should not exceed 999."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_Tdl <> 250) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Total load deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_TdlA") Then
            ' The absolute total load limit is checked against 0 to 99, with a recommended value
            ' of 30. For example, 35 gives a warning and 120 gives the "should not exceed 99"
            ' error.
            If ((curDesign.DeflictionLimit.ILoad_TdlA < 0) OrElse (curDesign.DeflictionLimit.ILoad_TdlA > 99)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_TdlA < 0)) Then
                    nError.Description = "Total load deflection limits (abslolute) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_TdlA > 99) Then
                    nError.Description = "Total load deflection limits (absolute) should not exceed 99."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_TdlA <> 30) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Total load deflection limits (abslolute). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_NFL") Then
            ' The valid frequency range is 0 to 10, inclusive.
            If ((curDesign.PartialLoads.ILoad_NFL < 0) OrElse (curDesign.PartialLoads.ILoad_NFL > 10)) Then
                ' Out-of-range frequencies, such as -1 or 12, get an error here and never reach
                ' the recommendation test below.
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.PartialLoads.ILoad_NFL < 0)) Then
                    nError.Description = "Natural frequency limit should not be less than 0."
                ElseIf (curDesign.PartialLoads.ILoad_NFL > 10) Then
                    nError.Description = "Natural frequency limit should not exceed 10."
                End If
                nError.Source = "Partial load factors"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.PartialLoads.ILoad_NFL <> 5) Then
                Dim nError As ErrorMessage = New ErrorMessage

                ' Chr(34) supplies the double quotes around the attribute value inside this
                ' string.
                nError.Description = "In most cases it is recommended that the natural frequency should not be below 5 Hz. For dance floor type applications the limit may be set higher. See <a href=" _
                    & Chr(34) & "http://steelbiz.org/Home/GenerateResourceView?ResourceID=1004434" & Chr(34) & ">SCI publication P354 </a>. Would you like to proceed?"
                nError.Source = "Partial load factors"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "Psf_Dead") Then
            ' Every load factor branch uses the same 0 to 9 range. Here, unlike the deflection
            ' limits, the recommendation test further down applies only under one design code.
            If ((curDesign.PartialLoads.Psf_Dead < 0) OrElse (curDesign.PartialLoads.Psf_Dead > 9)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.PartialLoads.Psf_Dead < 0)) Then
                    nError.Description = "Dead load partial safety factor should not be less than 0."
                ElseIf (curDesign.PartialLoads.Psf_Dead > 9) Then
                    nError.Description = "Dead load partial safety factor should not exceed 9."
                End If
                nError.Source = "Partial load factors"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curJopProps.curProject_iCode = "BS5950") Then
                ' The comparison is exact, so any value other than 1.4, even a very close one,
                ' raises the warning.
                Dim recommendedPsf_Dead As Double = 1.4

                ' For example, under BS5950 a dead load factor of 1.35 gives the warning and 1.4
                ' gives no entry.
                If (curDesign.PartialLoads.Psf_Dead <> recommendedPsf_Dead) Then
                    Dim nError As ErrorMessage = New ErrorMessage

                    nError.Description = "Dead load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                    nError.Source = "Partial load factors"
                    nError.PropertyName = propName
                    nError.Type = ErrorMessage.ErrorType.Warning.ToString
                    nError.Img = MessageManager.warningImg
                    MessageManager.DesignErrorList.Add(nError)
                End If

            End If
        ElseIf (propName = "Psf_SDead") Then
            ' Psf_SDead is held as text and parsed with Single.Parse for every comparison, so it
            ' must contain a number here. Single.Parse throws on text it cannot read as a number.
            If ((Single.Parse(curDesign.PartialLoads.Psf_SDead) < 0) OrElse (Single.Parse(curDesign.PartialLoads.Psf_SDead) > 9)) Then
                ' Each Single.Parse call runs before any message is added. If the text cannot be
                ' read as a number, the exception leaves this method with the old entry already
                ' removed and no new one added.
                Dim nError As ErrorMessage = New ErrorMessage

                If ((Single.Parse(curDesign.PartialLoads.Psf_SDead) < 0)) Then
                    nError.Description = "Super imposed load partial safety factor should not be less than 0."
                ElseIf (Single.Parse(curDesign.PartialLoads.Psf_SDead) > 9) Then
                    nError.Description = "Super imposed load partial safety factor should not exceed 9."
                End If
                nError.Source = "Partial load factors"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curJopProps.curProject_iCode = "BS5950") Then
                ' recommendedPsf_SDead is a Single, the same type as the parsed value. Text that
                ' parses to 1.4 is therefore compared at the same precision and gives no warning.
                Dim recommendedPsf_SDead As Single = 1.4

                If (Single.Parse(curDesign.PartialLoads.Psf_SDead) <> recommendedPsf_SDead) Then
                    Dim nError As ErrorMessage = New ErrorMessage

                    nError.Description = "Super imposed load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                    nError.Source = "Partial load factors"
                    nError.PropertyName = propName
                    nError.Type = ErrorMessage.ErrorType.Warning.ToString
                    nError.Img = MessageManager.warningImg
                    MessageManager.DesignErrorList.Add(nError)
                End If
            End If
        ElseIf (propName = "Psf_Live") Then
            ' The imposed load factor follows the dead load pattern: an error outside 0 to 9, and
            ' under BS5950 only, a warning for any departure from its own recommended value.
            If ((curDesign.PartialLoads.Psf_Live < 0) OrElse (curDesign.PartialLoads.Psf_Live > 9)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.PartialLoads.Psf_Live < 0)) Then
                    nError.Description = "Imposed load partial safety factor should not be less than 0."
                ElseIf (curDesign.PartialLoads.Psf_Live > 9) Then
                    nError.Description = "Imposed load partial safety factor should not exceed 9."
                End If
                nError.Source = "Partial load factors"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curJopProps.curProject_iCode = "BS5950") Then
                ' Under BS5950 the recommended imposed load factor is 1.6. For example, 1.5 gives
                ' a warning, 1.6 gives nothing, and 10 gives the range error instead.
                Dim recommendedPsf_Live As Double = 1.6

                If (curDesign.PartialLoads.Psf_Live <> recommendedPsf_Live) Then
                    Dim nError As ErrorMessage = New ErrorMessage

                    nError.Description = "Imposed load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                    nError.Source = "Partial load factors"
                    nError.PropertyName = propName
                    nError.Type = ErrorMessage.ErrorType.Warning.ToString
                    nError.Img = MessageManager.warningImg
                    MessageManager.DesignErrorList.Add(nError)
                End If
            End If
        ElseIf (propName = "Psf_Fire") Then
            ' The whole fire factor check runs only under BS5950. Under other codes a fire factor
            ' gets neither an error nor a warning, although any earlier message is still removed
            ' at the top.
            If (activeJopProps.curProject_iCode = "BS5950") Then
                ' Psf_Fire is converted with CDbl on each comparison. Under BS5950 the recommended
                ' value is 0.8.
                If ((CDbl(curDesign.PartialLoads.Psf_Fire) < 0) OrElse (CDbl(curDesign.PartialLoads.Psf_Fire) > 9)) Then
                    ' CDbl throws when the text cannot be converted. As with Psf_SDead, an
                    ' exception here leaves the property with its old message removed and nothing
                    ' added.
                    Dim nError As ErrorMessage = New ErrorMessage

                    If ((CDbl(curDesign.PartialLoads.Psf_Fire) < 0)) Then
                        nError.Description = "Fire loading partial safety factor should not be less than 0."
                    ElseIf (CDbl(curDesign.PartialLoads.Psf_Fire) > 9) Then
                        nError.Description = "Fire loading partial safety factor should not exceed 9."
                    End If
                    nError.Source = "Partial load factors"
                    nError.PropertyName = propName
                    nError.Type = ErrorMessage.ErrorType.Error.ToString
                    nError.Img = MessageManager.errorImg
                    MessageManager.DesignErrorList.Add(nError)
                ElseIf (curJopProps.curProject_iCode = "BS5950") Then
                    Dim recommendedPsf_Fire As Double = 0.8

                    If (CDbl(curDesign.PartialLoads.Psf_Fire) <> recommendedPsf_Fire) Then
                        Dim nError As ErrorMessage = New ErrorMessage

                        nError.Description = "Fire loading partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                        nError.Source = "Partial load factors"
                        nError.PropertyName = propName
                        nError.Type = ErrorMessage.ErrorType.Warning.ToString
                        nError.Img = MessageManager.warningImg
                        MessageManager.DesignErrorList.Add(nError)
                    End If

                End If
            End If
        ElseIf (propName = "ILoad_Cdlnp") Then
            ' The construction limit without ponding uses the 0 to 999 span-ratio range. Its
            ' recommended value, 180, is checked in the ElseIf below.
            If ((curDesign.DeflictionLimit.ILoad_Cdlnp < 0) OrElse (curDesign.DeflictionLimit.ILoad_Cdlnp > 999)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_Cdlnp < 0)) Then
                    nError.Description = "Construction stage deflection limit (span\)(no ponding) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_Cdlnp > 999) Then
                    nError.Description = "Construction stage deflection limit (span\)(no ponding) should not exceed 999."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_Cdlnp <> 180) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Construction stage deflection limit (span\) (no ponding). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        ElseIf (propName = "ILoad_CdlAnp") Then


            ' The absolute construction limit without ponding is checked against 0 to 99. Its
            ' recommended value is 20, where the ponding absolute limit ILoad_CdlA uses 30.
            If ((curDesign.DeflictionLimit.ILoad_CdlAnp < 0) OrElse (curDesign.DeflictionLimit.ILoad_CdlAnp > 99)) Then
                Dim nError As ErrorMessage = New ErrorMessage

                If ((curDesign.DeflictionLimit.ILoad_CdlAnp < 0)) Then
                    nError.Description = "Construction stage deflection limit (abslolute) (no ponding) should not be less than 0."
                ElseIf (curDesign.DeflictionLimit.ILoad_CdlAnp > 99) Then
                    nError.Description = "Construction stage deflection limit (abslolute) (no ponding) should not exceed 99."
                End If
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Error.ToString
                nError.Img = MessageManager.errorImg
                MessageManager.DesignErrorList.Add(nError)
            ElseIf (curDesign.DeflictionLimit.ILoad_CdlAnp <> 20) Then
                Dim nError As ErrorMessage = New ErrorMessage

                nError.Description = "Construction stage deflection limit (abslolute). This is not the limit recommended by the standard. Would you like to proceed?"
                nError.Source = "Defliction limit"
                nError.PropertyName = propName
                nError.Type = ErrorMessage.ErrorType.Warning.ToString
                nError.Img = MessageManager.warningImg
                MessageManager.DesignErrorList.Add(nError)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sets the minimum slab depth from the deck profile, the design code and whether studs are
    ''' present, then compares it with the concrete slab height.
    ''' </summary>
    Public Sub validateSlabDepth()
        ' curStruc is read from the same ComdeckStructure property as the longer paths below. The
        ' minimum depends on three inputs: the deck's Deck_EqName, the design code name and the
        ' stud diameter.
        Dim curStruc As LorvaraStructure = ProjectManager.Project.ComdeckStructure
        ' -1 is the sentinel for "no minimum". It stays -1 when the deck name matches none of the
        ' branches below.
        Dim minSlabDepth As Single = -1

        ' Deck names are matched by exact string. A profile not listed here leaves the minimum at
        ' -1 and skips the depth check.
        If (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 46") Then
            ' Within each deck name, the code test picks a pair of minimums. For the first five
            ' names, only the value with studs differs between the codes.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                ' A stud diameter of 0 means no studs. With studs, the BS5950 minimum is 5 lower
                ' than under other codes (110 against 115 here). Without studs, both codes give
                ' the same minimum.
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 110
                Else
                    minSlabDepth = 96
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 115
                Else
                    minSlabDepth = 96
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 51+" OrElse curStruc.Sheeting.Deck_EqName = "MelneNia 51") Then
            ' The 51+ and 51 names share these minimums: 101 without studs, and with studs 110
            ' under BS5950 or 115 under any other code.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 110
                Else
                    minSlabDepth = 101
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 115
                Else
                    minSlabDepth = 101
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia SR") Then
            ' For the SR name the minimum without studs is 105. With studs it follows the same 110
            ' or 115 split as the shallower names.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 110
                Else
                    minSlabDepth = 105
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 115
                Else
                    minSlabDepth = 105
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 60") Then
            ' For this profile, the BS5950 minimum is 110 with or without studs.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 110
                Else
                    minSlabDepth = 110
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 115
                Else
                    minSlabDepth = 110
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 80") Then
            ' The 80 profile has the highest minimums where studs still set one: 135 under BS5950
            ' and 140 otherwise. Without studs the minimum is 130 under either code.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 135
                Else
                    minSlabDepth = 130
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = 140
                Else
                    minSlabDepth = 130
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 100") Then
            ' From this profile on, the code test does not change the result, because both arms
            ' assign the same values.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    ' For this profile and the two deeper ones, studs remove the depth check
                    ' entirely (-1) under every code. Without studs, a fixed minimum applies.
                    minSlabDepth = -1
                Else
                    ' Without studs, the 100 profile needs a slab of at least 150 under any code.
                    ' For example, Slab_h 145 is reported against 150.
                    minSlabDepth = 150
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = -1
                Else
                    minSlabDepth = 150
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 210") Then
            ' The 210 profile needs at least 260 without studs. With studs it gets no minimum, so
            ' any Slab_h passes.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = -1
                Else
                    minSlabDepth = 260
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = -1
                Else
                    minSlabDepth = 260
                End If
            End If
        ElseIf (ProjectManager.Project.ComdeckStructure.Sheeting.Deck_EqName = "MelneNia 225") Then
            ' The 225 profile needs at least 275 without studs. As with the 100 and 210 profiles,
            ' studs leave the minimum at -1 and skip the check.
            If (ProjectManager.Project.Job_Props.curProject_iCode = "BS5950") Then
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = -1
                Else
                    minSlabDepth = 275
                End If
            Else
                If (ProjectManager.Project.ComdeckStructure.Studs.Stud_dia <> 0) Then
                    minSlabDepth = -1
                Else
                    minSlabDepth = 275
                End If
            End If
        End If

        ' A minimum of -1 means no minimum applies, so no error is raised. That covers any deck
        ' name not listed above, and the three deepest profiles when studs are present. A slab
        ' exactly at the minimum passes. Example: the 80 profile with studs under a code other
        ' than BS5950 gives a minimum of 140, so Slab_h 135 raises "Slab depth should not be less
        ' than 140".
        If ((minSlabDepth <> -1) And (ProjectManager.Project.ComdeckStructure.Concrete.Slab_h < minSlabDepth)) Then
            ' The message is only built when a real minimum exists and the slab is below it. For
            ' example, the 46 profile without studs under BS5950 gives 96, so Slab_h 90 is
            ' reported.
            Dim nError As ErrorMessage = New ErrorMessage

            nError.Type = ErrorMessage.ErrorType.Error.ToString
            nError.Source = "Concrete"
            nError.Img = MessageManager.errorImg
            ' PropertyName is fixed to "Slab_h", not to a name passed in. Every slab depth message
            ' is therefore keyed to the slab height input.
            nError.PropertyName = "Slab_h"
            ' minSlabDepth is a Single holding a whole number, so ToString prints it without a
            ' decimal part. The text then reads, for example, "Slab depth should not be less than
            ' 150".
            nError.Description = "Slab depth should not be less than " & minSlabDepth.ToString
            ' Slab depth errors go to the structure list, not the design list. This method only
            ' adds to that list and never looks up or removes an earlier Slab_h entry.
            MessageManager.StructureErrorList.Add(nError)
        End If
    End Sub
End Module
