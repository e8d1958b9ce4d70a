' Validates a project's design settings and load positions, adding ErrorMessage entries to
' DesignErrorList and LoadingErrorList instead of throwing. ValidateDesign walks through the fire,
' insulation, deflection-limit, natural-frequency and partial-factor settings, and most of them
' follow one pattern. A value outside its allowed range gives an Error, and an in-range value that
' differs from a recommended figure gives a Warning that asks the user to confirm.
' validateLoadsLocation runs the parallel, perpendicular and point load checks, each bounding
' positions by a deck length derived from the span settings. All checks read shared state from
' Project and the errorImg and warningImg fields, and none of them clears the lists, so any reset
' has to happen before they run.
Imports PRISAVIA
Imports LORVARA.RPU

Partial Public Module ValidationManager

#Region "Methods"

    ''' <summary>
    ''' Every check below is independent and built as If/ElseIf, so each adds at most one entry and
    ''' several fields can be reported in one pass. Range failures are Error entries with errorImg.
    ''' Recommended-value mismatches are Warning entries with warningImg, worded as a question for
    ''' the user.
    ''' </summary>
    Private Sub ValidateDesign()
        Dim minWallThickness As Double = 0.0
        Dim minGapBetweenWebs As Double = 0.0
        ' curDes is read once from Project.Design and is used only to choose the wording of range
        ' errors; the conditions themselves read Project.Design directly.
        Dim curDes As LorvaraDesign = Project.Design

        ' The slab continuity rule applies only to the SteelTimber client. It raises an Error when
        ' ConcreteSpanType is 0, Fire_Meth is 0, the design code is Eurocode or AS/NZS 2327, and
        ' the fire period is anything but 30. A period of exactly 30, another code or another
        ' client skips it.
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.LorvaraMelneNiaUIClient.SteelTimber Then
            If Project.ComdeckStructure.Span.ConcreteSpanType = 0 _
                AndAlso Project.Design.FireDes.Fire_Meth = 0 _
                    AndAlso (CurrentDesignCode.Name = "Eurocode" Or CurrentDesignCode.Name = "AS/NZS 2327") _
                    AndAlso Not Project.Design.FireDes.Fire_Prd = 30 Then
                ' Type is stored as the enum member's name text, and Source plus PropertyName
                ' identify which input the entry belongs to.
                Dim err As New ErrorMessage
                err.Type = ErrorMessage.ErrorType.Error.ToString
                err.Source = "Concrete"
                err.Img = errorImg
                err.PropertyName = "Slab_Continuity"
                err.Description = "The Mesh + Deck Method requires mesh reinforcement to be continuous over at least one support. Please modify the concrete slab span arrangement or change the fire design method to Bar Method"
                DesignErrorList.Add(err)
            End If
        End If

        'fire
        If Project.Design.FireDes.Fire_Pro < 0 OrElse Project.Design.FireDes.Fire_Pro > 100 Then
            ' Fire_Pro is a proportion bounded to 0 through 100 inclusive. The inner If only picks
            ' the message, because the outer test already guarantees that one of its two branches
            ' matches.
            Dim desErr As New ErrorMessage
            If curDes.FireDes.Fire_Pro < 0 Then
                desErr.Description = "Proportion of live load should not be less than 0."
            ElseIf curDes.FireDes.Fire_Pro > 100 Then
                desErr.Description = "Proportion of live load should not exceed 100."
            End If
            desErr.Source = "Fire design"
            desErr.PropertyName = "Fire_Pro"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        End If

        ' The insulation limits are checked at this point in the sequence, so any entries they add
        ' sit between the fire entry and the deflection-limit entries. The dispatcher at the end
        ' of the module picks the variant for the client.
        checkInsulationThicknessLimits()


        'Deflection limit
        If Project.Design.DeflictionLimit.ILoad_Cdl < 0 OrElse Project.Design.DeflictionLimit.ILoad_Cdl > 999 Then
            ' Construction stage span/ ratio, accepted range 0 to 999. For example 1000 gives an
            ' Error, 200 gives a Warning because it differs from the recommended 130, and exactly
            ' 130 adds nothing.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_Cdl < 0 Then
                desErr.Description = "Construction stage deflection limits (span/) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_Cdl > 999 Then
                desErr.Description = "Construction stage deflection limits (span/) should not exceed 999."
            End If
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_Cdl"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_Cdl = 130 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Construction stage deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "ILoad_Cdl"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)

        End If

        If Project.Design.DeflictionLimit.ILoad_CdlA < 0 OrElse Project.Design.DeflictionLimit.ILoad_CdlA > 99 Then
            ' Absolute limits use a narrower range of 0 to 99 than the span/ ratios; the
            ' recommended construction stage value here is 30.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_CdlA < 0 Then
                desErr.Description = "Construction stage deflection limits (absolute) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_CdlA > 99 Then
                desErr.Description = "Construction stage deflection limits (absolute) should not exceed 99."
            End If
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "ILoad_CdlA"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_CdlA = 30 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Construction stage deflection limits (absolute). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "ILoad_CdlA"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.DeflictionLimit.Iload_Idl < 0 OrElse Project.Design.DeflictionLimit.Iload_Idl > 999 Then
            ' Imposed load span/ ratio, accepted range 0 to 999.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.Iload_Idl < 0 Then
                desErr.Description = "Imposed load deflection limits (span/) should not be less than 0."
            ElseIf curDes.DeflictionLimit.Iload_Idl > 999 Then
                desErr.Description = "Imposed load deflection limits (span/) should not exceed 999."
            End If
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "Iload_Idl"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf (Project.Job_Props.curProject_iCode = "Eurocode" And Not (Project.Design.DeflictionLimit.Iload_Idl = 350)) Or (Project.Job_Props.curProject_iCode = "AS/NZS 2327" And Not (Project.Design.DeflictionLimit.Iload_Idl = 500)) Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Imposed load deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "Iload_Idl"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.DeflictionLimit.ILoad_IdlA < 0 OrElse Project.Design.DeflictionLimit.ILoad_IdlA > 99 Then
            ' Imposed load absolute limit: range 0 to 99, recommended 20.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_IdlA < 0 Then
                desErr.Description = "Imposed load  deflection limits (absolute) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_IdlA > 99 Then
                desErr.Description = "Imposed load deflection limits (absolute) should not exceed 99."
            End If
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "ILoad_IdlA"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_IdlA = 20 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Imposed load deflection limits (absolute). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Deflection limit"
            desErr.PropertyName = "ILoad_IdlA"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.DeflictionLimit.ILoad_Tdl < 0 OrElse Project.Design.DeflictionLimit.ILoad_Tdl > 999 Then
            ' Total load span/ ratio: range 0 to 999, recommended 250.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_Tdl < 0 Then
                desErr.Description = "Total load deflection limits (span/) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_Tdl > 999 Then
                desErr.Description = "Total load deflection limits (span/) should not exceed 999."
            End If
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_Tdl"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_Tdl = 250 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Total load deflection limits (span/). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_Tdl"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.DeflictionLimit.ILoad_TdlA < 0 OrElse Project.Design.DeflictionLimit.ILoad_TdlA > 99 Then
            ' Total load absolute limit: range 0 to 99, recommended 30.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_TdlA < 0 Then
                desErr.Description = "Total load deflection limits (abslolute) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_TdlA > 99 Then
                desErr.Description = "Total load deflection limits (absolute) should not exceed 99."
            End If
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_TdlA"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_TdlA = 30 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Total load deflection limits (abslolute). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_TdlA"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        'partial load factors
        If Project.Design.PartialLoads.ILoad_NFL < 0 OrElse Project.Design.PartialLoads.ILoad_NFL > 10 Then
            ' Natural frequency limit, in hertz per the warning text, with an accepted range of 0
            ' to 10. Any value other than exactly 5 prompts a Warning that mentions higher limits
            ' for dance floor uses.
            Dim desErr As New ErrorMessage
            If curDes.PartialLoads.ILoad_NFL < 0 Then
                desErr.Description = "Natural frequency limit should not be less than 0."
            ElseIf curDes.PartialLoads.ILoad_NFL > 10 Then
                desErr.Description = "Natural frequency limit should not exceed 10."
            End If
            desErr.Source = "Partial load factors"
            desErr.PropertyName = "ILoad_NFL"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.PartialLoads.ILoad_NFL = 5 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "In most cases it is recommended that the natural frequency should not be below 5 Hz. For dance floor Type applications the limit may be set higher. See <a href=""http://steelbiz.org/Home/GenerateResourceView?ResourceID=1004434"">LORVARA publication P354 </a>. Would you like to proceed?"
            desErr.Source = "Partial load factors"
            desErr.PropertyName = "ILoad_NFL"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.PartialLoads.Psf_Dead < 0 OrElse Project.Design.PartialLoads.Psf_Dead > 9 Then
            ' The dead load factor range of 0 to 9 applies under every code; the recommended-value
            ' Warning below is raised only for BS5950.
            Dim desErr As New ErrorMessage
            If curDes.PartialLoads.Psf_Dead < 0 Then
                desErr.Description = "Dead load partial safety factor should not be less than 0."
            ElseIf curDes.PartialLoads.Psf_Dead > 9 Then
                desErr.Description = "Dead load partial safety factor should not exceed 9."
            End If
            desErr.Source = "Partial load factors"
            desErr.PropertyName = "Psf_Dead"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Project.Job_Props.curProject_iCode = "BS5950" Then
            ' BS5950's recommended dead load factor is 1.4, compared for exact equality, so a
            ' value such as 1.41 warns.
            Dim a As Double = 1.4

            If Not Project.Design.PartialLoads.Psf_Dead = a Then
                Dim desErr As New ErrorMessage
                desErr.Description = "Dead load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                desErr.Source = "Partial load factors"
                desErr.PropertyName = "Psf_Dead"
                desErr.Type = ErrorMessage.ErrorType.Warning.ToString
                desErr.Img = warningImg
                DesignErrorList.Add(desErr)
            End If
        End If

        ' The superimposed dead load factor is checked only under BS5950; other codes skip both
        ' its range Error and its Warning.
        If Project.Job_Props.curProject_iCode = "BS5950" Then
            ' Declared as Single so the equality test compares like with like against the Single
            ' values produced by parsing below.
            Dim a As Single = 1.4

            ' Psf_SDead goes through Single.Parse on each use, which throws FormatException on
            ' text that is not a number instead of producing an ErrorMessage. Parsing follows the
            ' current culture's number format.
            If Single.Parse(Project.Design.PartialLoads.Psf_SDead) < 0 OrElse Single.Parse(Project.Design.PartialLoads.Psf_SDead) > 9 Then
                Dim desErr As New ErrorMessage
                If Single.Parse(Project.Design.PartialLoads.Psf_SDead) < 0 Then
                    desErr.Description = "Super imposed load partial safety factor should not be less than 0."
                ElseIf Single.Parse(Project.Design.PartialLoads.Psf_SDead) > 9 Then
                    desErr.Description = "Super imposed load partial safety factor should not exceed 9."
                End If
                desErr.Source = "Partial load factors"
                desErr.PropertyName = "Psf_SDead"
                desErr.Type = ErrorMessage.ErrorType.Error.ToString
                desErr.Img = errorImg
                DesignErrorList.Add(desErr)
            ElseIf Not Single.Parse(Project.Design.PartialLoads.Psf_SDead) = a Then
                Dim desErr As New ErrorMessage
                desErr.Description = "Super imposed load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                desErr.Source = "Partial load factors"
                desErr.PropertyName = "Psf_SDead"
                desErr.Type = ErrorMessage.ErrorType.Warning.ToString
                desErr.Img = warningImg
                DesignErrorList.Add(desErr)
            End If
        End If


        If Project.Design.PartialLoads.Psf_Live < 0 OrElse Project.Design.PartialLoads.Psf_Live > 9 Then
            ' Imposed load factor: range 0 to 9 under every code, and only BS5950 warns when it
            ' differs from 1.6.
            Dim desErr As New ErrorMessage
            If curDes.PartialLoads.Psf_Live < 0 Then
                desErr.Description = "Imposed load partial safety factor should not be less than 0."
            ElseIf curDes.PartialLoads.Psf_Live > 9 Then
                desErr.Description = "Imposed load partial safety factor should not exceed 9."
            End If
            desErr.Source = "Partial load factors"
            desErr.PropertyName = "Psf_Live"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Project.Job_Props.curProject_iCode = "BS5950" Then
            Dim a As Double = 1.6
            If Not Project.Design.PartialLoads.Psf_Live = a Then
                Dim desErr As New ErrorMessage
                desErr.Description = "Imposed load partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                desErr.Source = "Partial load factors"
                desErr.PropertyName = "Psf_Live"
                desErr.Type = ErrorMessage.ErrorType.Warning.ToString
                desErr.Img = warningImg
                DesignErrorList.Add(desErr)
            End If
        End If


        If Project.Job_Props.curProject_iCode = "BS5950" Then
            ' The fire loading factor is converted with CDbl and checked only under BS5950, with a
            ' range of 0 to 9.
            If CDbl(Project.Design.PartialLoads.Psf_Fire) < 0 OrElse CDbl(Project.Design.PartialLoads.Psf_Fire) > 9 Then
                Dim desErr As New ErrorMessage
                If CDbl(curDes.PartialLoads.Psf_Fire) < 0 Then
                    desErr.Description = "Fire loading partial safety factor should not be less than 0."
                ElseIf CDbl(curDes.PartialLoads.Psf_Fire) > 9 Then
                    desErr.Description = "Fire loading partial safety factor should not exceed 9."
                End If
                desErr.Source = "Partial load factors"
                desErr.PropertyName = "Psf_Fire"
                desErr.Type = ErrorMessage.ErrorType.Error.ToString
                desErr.Img = errorImg
                DesignErrorList.Add(desErr)
            ElseIf Project.Job_Props.curProject_iCode = "BS5950" Then
                Dim a As Double = 0.8
                ' The recommended BS5950 fire factor is 0.8; for example 0.9 warns and 0.8 passes.
                If Not CDbl(Project.Design.PartialLoads.Psf_Fire) = a Then
                    Dim desErr As New ErrorMessage
                    desErr.Description = "Fire loading partial safety factor. This is not the limit recommended by the standard. Would you like to proceed?"
                    desErr.Source = "Partial load factors"
                    desErr.PropertyName = "Psf_Fire"
                    desErr.Type = ErrorMessage.ErrorType.Warning.ToString
                    desErr.Img = warningImg
                    DesignErrorList.Add(desErr)
                End If
            End If
        End If

        If Project.Design.DeflictionLimit.ILoad_Cdlnp < 0 OrElse Project.Design.DeflictionLimit.ILoad_Cdlnp > 999 Then
            ' No-ponding construction stage span/ ratio: range 0 to 999, recommended 180, which
            ' differs from the 130 expected for ILoad_Cdl.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_Cdlnp < 0 Then
                desErr.Description = "Construction stage deflection limit (span\)(no ponding) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_Cdlnp > 999 Then
                desErr.Description = "Construction stage deflection limit (span\)(no ponding) should not exceed 999."
            End If
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_Cdlnp"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_Cdlnp = 180 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Construction stage deflection limit (span\)(no ponding). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_Cdlnp"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If

        If Project.Design.DeflictionLimit.ILoad_CdlAnp < 0 OrElse Project.Design.DeflictionLimit.ILoad_CdlAnp > 99 Then
            ' No-ponding construction stage absolute limit: range 0 to 99, recommended 20.
            Dim desErr As New ErrorMessage
            If curDes.DeflictionLimit.ILoad_CdlAnp < 0 Then
                desErr.Description = "Construction stage deflection limit (abslolute) (no ponding) should not be less than 0."
            ElseIf curDes.DeflictionLimit.ILoad_CdlAnp > 99 Then
                desErr.Description = "Construction stage deflection limit (abslolute) (no ponding) should not exceed 99."
            End If
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_CdlAnp"
            desErr.Type = ErrorMessage.ErrorType.Error.ToString
            desErr.Img = errorImg
            DesignErrorList.Add(desErr)
        ElseIf Not Project.Design.DeflictionLimit.ILoad_CdlAnp = 20 Then
            Dim desErr As New ErrorMessage
            desErr.Description = "Construction stage deflection limit (abslolute) (no ponding). This is not the limit recommended by the standard. Would you like to proceed?"
            desErr.Source = "Defliction limit"
            desErr.PropertyName = "ILoad_CdlAnp"
            desErr.Type = ErrorMessage.ErrorType.Warning.ToString
            desErr.Img = warningImg
            DesignErrorList.Add(desErr)
        End If
    End Sub

    ''' <summary>
    ''' Runs the three location checks in a fixed order (parallel, then perpendicular, then point),
    ''' so LoadingErrorList entries come out grouped by load type in that order. Each check works
    ''' out the deck length itself, so each can also be called on its own.
    ''' </summary>
    Public Sub validateLoadsLocation()

        validateParallelLoadsLocation()
        validatePerpendicularLoadsLocation()
        validatePointLoadsLocation()

    End Sub

    ''' <summary>
    ''' Each perpendicular line load must lie on the deck, and its full width b0 must fit, so the
    ''' centre x needs at least b0/2 of deck on each side. Entries use PropertyName
    ''' PerpendicularLocation followed by the load number, which ties them to that particular load.
    ''' </summary>
    Public Sub validatePerpendicularLoadsLocation()
        Dim loadNumString As String
        Dim maxXInDeck As Double = 0
        ' Deck length in mm: SpanType 2 takes the larger of Span1 and Span2, and any other span
        ' type uses Span1 alone. Spans are multiplied by 1000 to match the mm in the messages; for
        ' example, Span1 3.5 and Span2 4.2 with SpanType 2 give 4200.
        If Project.ComdeckStructure.Span.SpanType = 2 Then
            maxXInDeck = Math.Max(Project.ComdeckStructure.Span.Span1 * 1000, Project.ComdeckStructure.Span.Span2 * 1000)
        Else
            maxXInDeck = Project.ComdeckStructure.Span.Span1 * 1000
        End If
        ' perpendicular loading
        For Each aLoad As PerpendicularLoad In Project.Loading.PerpendicularLoads

            loadNumString = aLoad.Number.ToString

            ' The position range is tested first, and the ElseIf runs the width test only when x
            ' itself lies on the deck, so each load adds at most one entry.
            If aLoad.Perpendicular_x < 0 OrElse aLoad.Perpendicular_x > maxXInDeck Then
                Dim loadErr As New ErrorMessage
                If aLoad.Perpendicular_x < 0 Then
                    loadErr.Description = "Location of perpendicular line load should not be less than 0."
                ElseIf aLoad.Perpendicular_x > maxXInDeck Then
                    loadErr.Description = "Location of perpendicular line load should not exceed " & maxXInDeck.ToString & " mm."
                End If
                loadErr.Source = "Perpendicular loading"
                loadErr.PropertyName = "PerpendicularLocation" & loadNumString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            ElseIf aLoad.Perpendicular_x + (aLoad.Perpendicular_b0) / 2 > maxXInDeck OrElse aLoad.Perpendicular_x < (aLoad.Perpendicular_b0) / 2 Then
                Dim loadErr As New ErrorMessage
                loadErr.Description = " The specified perpendicular load number(" & loadNumString & ")  extends beyond the deck. Please amend the location or width."
                loadErr.Source = "Perpendicular loading"
                loadErr.PropertyName = "PerpendicularLocation" & loadNumString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parallel loads are checked by their start and end distances along the deck. The three tests
    ''' are separate Ifs rather than ElseIf, so one load can add up to three entries. For example,
    ''' on a 4200 mm deck, start 5000 and end 4500 give a start range Error, a start-after-end Error
    ''' and an end range Error.
    ''' </summary>
    Public Sub validateParallelLoadsLocation()
        Dim loadNumString As String
        Dim maxXInDeck As Double = 0
        If Project.ComdeckStructure.Span.SpanType = 2 Then
            maxXInDeck = Math.Max(Project.ComdeckStructure.Span.Span1 * 1000, Project.ComdeckStructure.Span.Span2 * 1000)
        Else
            maxXInDeck = Project.ComdeckStructure.Span.Span1 * 1000
        End If

        ' parallel loading
        For Each aLoad As ParallelLoad In Project.Loading.ParallelLoads
            loadNumString = aLoad.Number.ToString

            If aLoad.Parallel_loadStart < 0 OrElse
            aLoad.Parallel_loadStart > maxXInDeck Then
                Dim loadErr As New ErrorMessage
                If aLoad.Parallel_loadStart < 0 Then
                    loadErr.Description = "Start distance of parallel load should not be less than 0."
                ElseIf aLoad.Parallel_loadStart > maxXInDeck Then
                    loadErr.Description = "Start distance of parallel load should not exceed " & maxXInDeck.ToString & " mm."
                End If
                loadErr.Source = "Parallel loading"
                loadErr.PropertyName = "ParallelStartDistance" & aLoad.Number.ToString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            End If

            ' Equal start and end pass; only a start strictly greater than the end fails. This
            ' entry uses the same ParallelStartDistance property name as the start range error, so
            ' both attach to the start field.
            If aLoad.Parallel_loadStart > aLoad.Parallel_loadEnd Then
                Dim loadErr As New ErrorMessage
                loadErr.Description = "Start distance of parallel load should not exceed the end distance."
                loadErr.Source = "Parallel loading"
                loadErr.PropertyName = "ParallelStartDistance" & aLoad.Number.ToString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            End If

            ' The end distance is range-checked independently of the start, under its own
            ' ParallelEndDistance property name.
            If aLoad.Parallel_loadEnd < 0 OrElse aLoad.Parallel_loadEnd > maxXInDeck Then
                Dim loadErr As New ErrorMessage
                If aLoad.Parallel_loadEnd < 0 Then
                    loadErr.Description = "End distance of parallel load should not be less than 0."
                ElseIf aLoad.Parallel_loadEnd > maxXInDeck Then
                    loadErr.Description = "End distance of parallel load should not exceed " & maxXInDeck.ToString & "mm."
                End If
                loadErr.Source = "Parallel loading"
                loadErr.PropertyName = "ParallelEndDistance" & aLoad.Number.ToString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Point loads follow the same pattern as perpendicular loads, with Point_length as the loaded
    ''' extent centred on Point_location.
    ''' </summary>
    Public Sub validatePointLoadsLocation()
        Dim loadNumString As String
        Dim maxXInDeck As Double = 0
        If Project.ComdeckStructure.Span.SpanType = 2 Then
            maxXInDeck = Math.Max(Project.ComdeckStructure.Span.Span1 * 1000, Project.ComdeckStructure.Span.Span2 * 1000)
        Else
            maxXInDeck = Project.ComdeckStructure.Span.Span1 * 1000
        End If

        ' point loading
        For Each aLoad As PointLoading In Project.Loading.PointLoads
            loadNumString = aLoad.Number.ToString

            ' The position range is tested first; the extent test below runs only for positions
            ' that lie on the deck, so each point load adds at most one entry.
            If aLoad.Point_location < 0 OrElse
           aLoad.Point_location > maxXInDeck Then
                Dim loadErr As New ErrorMessage
                If aLoad.Point_location < 0 Then
                    loadErr.Description = "Location of point load should not be less than 0."
                ElseIf aLoad.Point_location > maxXInDeck Then
                    loadErr.Description = "Location of point load should not exceed " & maxXInDeck.ToString & " mm."
                End If
                loadErr.Source = "Point loading"
                loadErr.PropertyName = "PointLocation" & loadNumString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            ElseIf aLoad.Point_location + (aLoad.Point_length) / 2 > maxXInDeck OrElse aLoad.Point_location < (aLoad.Point_length) / 2 Then
                Dim loadErr As New ErrorMessage
                loadErr.Description = " The specified point load number(" & loadNumString & ")  extends beyond the deck. Please amend the location or length."
                loadErr.Source = "Point loading"
                loadErr.PropertyName = "PointLocation" & loadNumString
                loadErr.Type = ErrorMessage.ErrorType.Error.ToString
                loadErr.Img = errorImg
                LoadingErrorList.Add(loadErr)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Chooses the insulation thickness checks by UI client: SteelTimber uses the _ST variant and
    ''' any other client uses the MelneNia variant. The result of the chosen variant is returned
    ''' unchanged.
    ''' </summary>
    Public Function checkInsulationThicknessLimits() As Boolean
        If ComSlabRes.MelneNiaResourcesManager.Client = ComSlabRes.LorvaraMelneNiaUIClient.SteelTimber Then
            Return checkInsulationThicknessLimits_ST()
        Else
            Return checkInsulationThicknessLimits_MelneNia()
        End If
    End Function

#End Region
End Module
