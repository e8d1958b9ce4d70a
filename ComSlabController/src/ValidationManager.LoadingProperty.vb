Partial Public Module ValidationManager

    ''' <summary>
    ''' Checks again the single loading input named by propName and adds at most one new message for
    ''' it to LoadingErrorList. Hard limits give an Error. Values inside the limits but beyond a
    ''' typical value give a Warning that asks the user to confirm. A name that matches no branch
    ''' only has its old message removed.
    ''' </summary>
    Public Sub ValidateLoading(propName As String)
        Dim newCol As Double = 0
        Dim newTrib As Double = 0
        ' UDL is the project's loading object. Area loads and screed values are read through its
        ' nested UDL member, while the load counts and the current parallel, perpendicular and
        ' point items are read from it directly. Every branch reads values already stored in the
        ' project, so the caller must write the new value into the project before calling this
        ' method.
        Dim UDL As LorvaraLoading = ProjectManager.Project.Loading
        ' The structure is read only by the distance and location branches, which take Span1 from
        ' it to bound positions along the span.
        Dim stc As LorvaraStructure = ProjectManager.Project.ComdeckStructure
        ' The message already held for this property is removed before the value is checked again.
        ' A corrected value then clears its earlier error or warning instead of leaving a stale
        ' one next to the new result.
        Dim errMsg As ErrorMessage = MessageManager.GetMessage(MessageManager.LoadingErrorList, propName)
        ' When GetMessage gives Nothing, which this IsNot test allows for, nothing is removed and
        ' the check goes on as for a property with no earlier message.
        If errMsg IsNot Nothing Then
            ' Only the one message returned is removed. Each call here adds at most one message
            ' for propName, so repeated calls keep no more than one message per name from this
            ' method.
            MessageManager.LoadingErrorList.Remove(errMsg)
        End If
        ' Property names are compared exactly, so callers must pass them spelled and cased as
        ' written in these branches.
        If propName = "ILoad_Ilo" Then
            ' The hard-limit test comes first, so a value outside 0 to 99 gets only the error,
            ' never the warning as well. Both bounds are strict, so 0 and 99 themselves pass.
            ' Example: 12 gives the warning, and 120 gives only the error.
            If UDL.UDL.ILoad_Ilo < 0 OrElse UDL.UDL.ILoad_Ilo > 99 Then
                ' The outer test lets in only values below 0 or above 99, so exactly one of the
                ' two assignments below sets Description. The inner ElseIf never falls through
                ' with Description left unset.
                Dim newError As New ErrorMessage
                If UDL.UDL.ILoad_Ilo < 0 Then
                    newError.Description = "Imposed load should not be less than 0."
                ElseIf UDL.UDL.ILoad_Ilo > 99 Then
                    newError.Description = "Imposed load should not exceed 99."
                End If
                ' Source groups the message under the loading input it belongs to. All area loads
                ' and screed values use "UDL loading".
                newError.Source = "UDL loading"
                ' PropertyName holds the same string that was passed to GetMessage at the top of
                ' this call, so the name used for the lookup and the name stored on the message
                ' stay identical.
                newError.PropertyName = propName
                ' Type and Img are set as a pair: an Error always carries errorImg and a Warning
                ' always carries warningImg. Keep them together when adding a branch.
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                ' The message is appended only after the old one was removed above, so this call
                ' never leaves both the old and the new result for this name in the list.
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.ILoad_Ilo > 10.0F Then
                Dim newError As New ErrorMessage
                ' The Warning text asks the user to confirm. This method only records the message
                ' and does not block or accept the value itself.
                newError.Description = "The imposed load is greater than 10kN/m². This is an unusually high value. Would you like to proceed?"
                ' The warning keeps the same Source as the error, so both outcomes for this input
                ' fall in the same group.
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                ' Type stores the enum member's name through ToString, so the message carries the
                ' text form of ErrorType, not the enum value.
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
        ElseIf propName = "ILoad_Sfi" Then
            ' Finishes load follows the same two-step rule as the imposed load, with the hard
            ' limits of 0 and 99 tested first and the typical limit second. Example: 100 gives
            ' only the error, and -1 gives the "less than 0" error.
            If UDL.UDL.ILoad_Sfi < 0 OrElse UDL.UDL.ILoad_Sfi > 99 Then
                Dim newError As New ErrorMessage
                If UDL.UDL.ILoad_Sfi < 0 Then
                    newError.Description = "Finishes load should not be less than 0."
                ElseIf UDL.UDL.ILoad_Sfi > 99 Then
                    newError.Description = "Finishes load should not exceed 99."
                End If
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.ILoad_Sfi > 3.0F Then
                Dim newError As New ErrorMessage
                newError.Description = "The finishes load is greater than 3 kN/m². This is an unusually high value. Would you like to proceed?"
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
        ElseIf propName = "ILoad_Ilp" Then
            ' Partitions load uses the same 0 to 99 hard limits. Example: -0.5 fails the lower
            ' bound and gets the "less than 0" text.
            If UDL.UDL.ILoad_Ilp < 0 OrElse UDL.UDL.ILoad_Ilp > 99 Then
                Dim newError As New ErrorMessage
                If UDL.UDL.ILoad_Ilp < 0 Then
                    newError.Description = "Partitions load should not be less than 0."
                ElseIf UDL.UDL.ILoad_Ilp > 99 Then
                    newError.Description = "Partitions load should not exceed 99."
                End If
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.ILoad_Ilp > 2.0F Then
                Dim newError As New ErrorMessage
                newError.Description = "The partitions load is greater than 2 kN/m². This is an unusually high value. Would you like to proceed?"
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
        ElseIf propName = "ILoad_Scs" Then
            ' Ceiling and services load also uses hard limits of 0 and 99. Example: 99.5 gives the
            ' error.
            If UDL.UDL.ILoad_Scs < 0 OrElse UDL.UDL.ILoad_Scs > 99 Then
                Dim newError As New ErrorMessage
                If UDL.UDL.ILoad_Scs < 0 Then
                    newError.Description = "Ceiling\service load should not be less than 0."
                ElseIf UDL.UDL.ILoad_Scs > 99 Then
                    newError.Description = "Ceiling\service load should not exceed 99."
                End If
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.ILoad_Scs > 3.0F Then
                Dim newError As New ErrorMessage
                newError.Description = "The ceiling/services load is greater than 3 kN/m². This is an unusually high value. Would you like to proceed?"
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
        ElseIf propName = "Slab_hs" Then
            ' Screed depth is in mm, so its hard limit of 999 is wider than the 99 used for area
            ' loads. The warning band runs from just above 100 up to 999.
            If UDL.UDL.Slab_hs < 0 OrElse UDL.UDL.Slab_hs > 999 Then
                ' Description is chosen from the bound that failed. Example: -5 gives the "less
                ' than 0" text, and 1200 gives the "exceed 999" text.
                Dim newError As New ErrorMessage
                If UDL.UDL.Slab_hs < 0 Then
                    newError.Description = "Screed depth should not be less than 0."
                ElseIf UDL.UDL.Slab_hs > 999 Then
                    newError.Description = "Screed depth should not exceed 999."
                End If
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.Slab_hs > 100.0F Then
                Dim newError As New ErrorMessage
                newError.Description = "The screed depth is greater than 100 mm. This is an unusually high value. Would you like to proceed?"
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
            ' This runs after the screed depth message is settled, whatever the outcome. The fire
            ' period messages are therefore checked again each time screed depth is validated,
            ' even when depth itself raised nothing.
            ValidateDesign("Fire_Prd")
        ElseIf propName = "Slab_RhoS" Then
            ' Density has a hard limit of 9999 and a typical limit of 2200 kg/m3. Example: 2400
            ' warns, and 10000 gives only the error.
            If UDL.UDL.Slab_RhoS < 0 OrElse UDL.UDL.Slab_RhoS > 9999 Then
                ' Density messages keep Source "UDL loading", the same group as the area loads and
                ' screed depth.
                Dim newError As New ErrorMessage
                If UDL.UDL.Slab_RhoS < 0 Then
                    newError.Description = "Screed density load should not be less than 0."
                ElseIf UDL.UDL.Slab_RhoS > 9999 Then
                    newError.Description = "Screed density load should not exceed 9999."
                End If
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            ElseIf UDL.UDL.Slab_RhoS > 2200.0F Then
                Dim newError As New ErrorMessage
                newError.Description = "The screed density is greater than 2200 kg/m3. This is an unusually high value. Would you like to proceed?"
                newError.Source = "UDL loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                newError.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
        ElseIf propName = "NomberOfParallel" Then
            ' Hard limits only, from 0 to 5 inclusive. No warning is raised for any count inside
            ' that range.
            If UDL.NumberOfParralel < 0 OrElse UDL.NumberOfParralel > 5 Then
                ' Example: a count of 6 gives the "exceed 5" error, and -1 gives the "less than 0"
                ' error.
                Dim newError As New ErrorMessage
                If UDL.NumberOfParralel < 0 Then
                    newError.Description = "Number of parallel load should not be less than 0."
                ElseIf UDL.NumberOfParralel > 5 Then
                    newError.Description = "Number of parallel load should not exceed 5."
                End If
                ' Count messages use Source "Parallel loading", the same group as the messages for
                ' individual parallel items, not "UDL loading".
                newError.Source = "Parallel loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
            ' Changing the number of parallel loads also re-runs the Mesh_area structure check, so
            ' its messages follow the new count.
            ValidateStructure("Mesh_area")

            ' parallel load part 

        ElseIf propName.StartsWith("Parallel") Then
            ' Item property names end with the number of the current item, and only
            ' CurrentParallel is read. Example: "ParallelWidth3" is checked only while
            ' CurrentParallel.Number is 3. For any other number no inner branch matches, and the
            ' earlier message is simply removed.
            If propName = "ParallelDeadComponent" + UDL.CurrentParallel.Number.ToString() Then
                ' Line load components share the 0 to 99 hard limits used for area loads, but warn
                ' above 15 kN/m.
                If UDL.CurrentParallel.Parallel_dead < 0 OrElse UDL.CurrentParallel.Parallel_dead > 99 Then
                    ' Both components of the current parallel item use the 0 to 99 limits.
                    ' Example: 120 kN/m gives the "exceed 99" error without the 15 kN/m warning.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentParallel.Parallel_dead < 0 Then
                        newError.Description = "Super dead component of parallel line load should not be less than 0."
                    ElseIf UDL.CurrentParallel.Parallel_dead > 99 Then
                        newError.Description = "Super dead component of parallel line load should not exceed 99."
                    End If
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentParallel.Parallel_dead > 15.0F Then
                    Dim newError As New ErrorMessage
                    ' The warning names the load by its Number so the user can tell which of
                    ' several parallel loads is affected.
                    newError.Description = "The value of the super dead component of the parallel line load number(" + UDL.CurrentParallel.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "ParallelLiveComponent" + UDL.CurrentParallel.Number.ToString() Then
                ' The live component has the same limits as the dead component and is read from
                ' the same current item. Example: item 2 with a live value of 20 gives a warning
                ' that mentions number(2).
                If UDL.CurrentParallel.Parallel_live < 0 OrElse UDL.CurrentParallel.Parallel_live > 99 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentParallel.Parallel_live < 0 Then
                        newError.Description = "Live component of parallel line load should not be less than 0."
                    ElseIf UDL.CurrentParallel.Parallel_live > 99 Then
                        newError.Description = "Live component of parallel line load should not exceed 99."
                    End If
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentParallel.Parallel_live > 15.0F Then
                    Dim newError As New ErrorMessage
                    ' Number comes from the current item, so the number in the warning and the
                    ' suffix of propName always refer to the same item.
                    newError.Description = "The value of the live component of the parallel line load number(" + UDL.CurrentParallel.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "ParallelWidth" + UDL.CurrentParallel.Number.ToString() Then
                ' Width is in mm. The error applies outside 0 to 999, and the warning from just
                ' above 500 up to 999. Example: 600 warns and 1000 gives only the error.
                If UDL.CurrentParallel.Parallel_b0 < 0 OrElse UDL.CurrentParallel.Parallel_b0 > 999 Then
                    ' Width errors quote the fixed 999 bound rather than a span, so this check
                    ' does not depend on the structure.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentParallel.Parallel_b0 < 0 Then
                        newError.Description = "Width of parallel line load should not be less than 0."
                    ElseIf UDL.CurrentParallel.Parallel_b0 > 999 Then
                        newError.Description = "Width of parallel line load should not exceed 999."
                    End If
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentParallel.Parallel_b0 > 500.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The width of the parallel line load number(" + UDL.CurrentParallel.Number.ToString() + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "ParallelStartDistance" + UDL.CurrentParallel.Number.ToString() Then
                ' Span1 is multiplied by 1000 so it can be compared with distances given in mm.
                ' Example: a Span1 of 6.5 gives 6500, so start distances from 0 to 6500 pass.
                ' Distances have hard limits only, with no warning band.
                Dim sctSpan As Double = stc.Span.Span1 * 1000
                ' Both bounds are inclusive. With a Span1 of 6.5, a start of 0 or 6500 passes and
                ' 6501 gives the error. If Span1 is 0, sctSpan is 0 and only a start of 0 passes.
                If UDL.CurrentParallel.Parallel_loadStart < 0 OrElse UDL.CurrentParallel.Parallel_loadStart > sctSpan Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentParallel.Parallel_loadStart < 0 Then
                        newError.Description = "Start distance of parallel line load should not be less than 0."
                    ElseIf UDL.CurrentParallel.Parallel_loadStart > sctSpan Then
                        ' The message quotes the scaled span, so with a Span1 of 6.5 it reads
                        ' "should not exceed 6500 mm."
                        newError.Description = "Start distance of parallel line load should not exceed " + sctSpan.ToString() + " mm."
                    End If
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "ParallelEndDistance" + UDL.CurrentParallel.Number.ToString() Then
                ' sctSpan is computed again here from Span1 as it is at this call. A later change
                ' of span does not alter a message already recorded for this distance; the message
                ' changes only when this distance is checked again.
                Dim sctSpan As Double = stc.Span.Span1 * 1000
                ' Start and end distances are each checked only against 0 and the span. This
                ' branch does not compare the end with the start.
                If UDL.CurrentParallel.Parallel_loadEnd < 0 OrElse UDL.CurrentParallel.Parallel_loadEnd > sctSpan Then
                    ' Example: with a Span1 of 6.5, an end of 7000 gives "should not exceed 6500
                    ' mm." and -10 gives the "less than 0" error.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentParallel.Parallel_loadEnd < 0 Then
                        newError.Description = "End distance of parallel line load should not be less than 0."
                    ElseIf UDL.CurrentParallel.Parallel_loadEnd > sctSpan Then
                        ' sctSpan.ToString() formats with the current culture, so a span in mm
                        ' that has a fraction, such as 6500.5, appears with that culture's decimal
                        ' separator.
                        newError.Description = "End distance of parallel line load should not exceed " + sctSpan.ToString() + " mm."
                    End If
                    newError.Source = "Parallel loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            End If
        ElseIf propName = "NumberOfPerpendicular" Then
            ' Perpendicular loads allow up to 10, while parallel and point loads allow at most 5.
            ' The count has hard limits only.
            If UDL.NumberOfPerpendicular < 0 OrElse UDL.NumberOfPerpendicular > 10 Then
                ' Example: 11 perpendicular loads give the "exceed 10" error, while 10 pass with
                ' no message.
                Dim newError As New ErrorMessage
                If UDL.NumberOfPerpendicular < 0 Then
                    newError.Description = "Number of perpendicular load should not be less than 0."
                ElseIf UDL.NumberOfPerpendicular > 10 Then
                    newError.Description = "Number of perpendicular load should not exceed 10."
                End If
                ' The count messages and the messages for individual perpendicular items share
                ' Source "Perpendicular loading".
                newError.Source = "Perpendicular loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
            ' As with parallel loads, changing the perpendicular count re-runs the Mesh_area
            ' structure check.
            ValidateStructure("Mesh_area")

        ElseIf propName.StartsWith("perpendicular") Then
            ' The lowercase prefix here must match the lowercase StartsWith test above. A name
            ' such as "PerpendicularWidth2" falls into no branch.
            If propName = "perpendicularDeadComponent" + UDL.CurrentPerpendicular.Number.ToString() Then
                ' Values are read from CurrentPerpendicular, so the check applies only to the item
                ' whose Number matches the suffix of propName. Example:
                ' "perpendicularDeadComponent1" with a CurrentPerpendicular.Number of 1 tests that
                ' item's dead component against 0 and 99.
                If UDL.CurrentPerpendicular.Perpendicular_dead < 0 OrElse UDL.CurrentPerpendicular.Perpendicular_dead > 99 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPerpendicular.Perpendicular_dead < 0 Then
                        newError.Description = "Super dead component of perpendicular line load should not be less than 0."
                    ElseIf UDL.CurrentPerpendicular.Perpendicular_dead > 99 Then
                        newError.Description = "Super dead component of perpendicular line load should not exceed 99."
                    End If
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPerpendicular.Perpendicular_dead > 15.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The value of the super dead component of the perpendicular line load number(" + UDL.CurrentPerpendicular.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "perpendicularLiveComponent" + UDL.CurrentPerpendicular.Number.ToString() Then
                ' The live component has the same 0 to 99 hard limits, so 100 gives only the
                ' error.
                If UDL.CurrentPerpendicular.Perpendicular_live < 0 OrElse UDL.CurrentPerpendicular.Perpendicular_live > 99 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPerpendicular.Perpendicular_live < 0 Then
                        newError.Description = "Live component of perpendicular line load should not be less than 0."
                    ElseIf UDL.CurrentPerpendicular.Perpendicular_live > 99 Then
                        newError.Description = "Live component of perpendicular line load should not exceed 99."
                    End If
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPerpendicular.Perpendicular_live > 15.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The value of the live component of the perpendicular line load number(" + UDL.CurrentPerpendicular.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "perpendicularWidth" + UDL.CurrentPerpendicular.Number.ToString() Then
                ' Same width rule as for parallel loads: error outside 0 to 999, warning above
                ' 500.
                If UDL.CurrentPerpendicular.Perpendicular_b0 < 0 OrElse UDL.CurrentPerpendicular.Perpendicular_b0 > 999 Then
                    ' Example: a width of 1500 mm gives the "exceed 999" error, while 700 falls
                    ' through to the warning below.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPerpendicular.Perpendicular_b0 < 0 Then
                        newError.Description = "Width of perpendicular line load should not be less than 0."
                    ElseIf UDL.CurrentPerpendicular.Perpendicular_b0 > 999 Then
                        newError.Description = "Width of perpendicular line load should not exceed 999."
                    End If
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPerpendicular.Perpendicular_b0 > 500.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The width of the perpendicular line load number(" + UDL.CurrentPerpendicular.Number.ToString() + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "perpendicularLocation" + UDL.CurrentPerpendicular.Number.ToString() Then
                ' The location must lie within the span in mm. Example: a Span1 of 8 allows
                ' locations from 0 to 8000.
                Dim sctSpan As Double = stc.Span.Span1 * 1000
                ' The bounds are inclusive. With a Span1 of 8, locations of 0 and 8000 pass, while
                ' 8000.5 gives the error with text that reads "should not exceed 8000 mm."
                If UDL.CurrentPerpendicular.Perpendicular_x < 0 OrElse UDL.CurrentPerpendicular.Perpendicular_x > sctSpan Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPerpendicular.Perpendicular_x < 0 Then
                        newError.Description = "Location of perpendicular line load should not be less than 0."
                    ElseIf UDL.CurrentPerpendicular.Perpendicular_x > sctSpan Then
                        newError.Description = "Location of perpendicular line load should not exceed " + sctSpan.ToString() + " mm."
                    End If
                    newError.Source = "Perpendicular loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            End If
            ' point load part
        ElseIf propName = "NumberOfPoint" Then
            ' Point counts share the limit of 5 used for parallel loads. Example: 6 gives the
            ' error and 5 passes.
            If UDL.NumberOfPoint < 0 OrElse UDL.NumberOfPoint > 5 Then
                Dim newError As New ErrorMessage
                If UDL.NumberOfPoint < 0 Then
                    newError.Description = "Number of point load should not be less than 0."
                ElseIf UDL.NumberOfPoint > 5 Then
                    newError.Description = "Number of point load should not exceed 5."
                End If
                ' Source "Point loading" groups the count with the messages for individual point
                ' items.
                newError.Source = "Point loading"
                newError.PropertyName = propName
                newError.Type = ErrorMessage.ErrorType.Error.ToString()
                newError.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(newError)
            End If
            ' Changing the point load count also re-runs the Mesh_area structure check.
            ValidateStructure("Mesh_area")
        ElseIf propName.StartsWith("Point") Then
            ' Point load components are forces in kN and warn above 50, unlike the 15 kN/m typical
            ' limit on line load components.
            If propName = "PointDeadComponent" + UDL.CurrentPoint.Number.ToString() Then
                ' Point components use the same 0 to 99 hard limits as line loads. Example: a
                ' point dead load of 100 kN gives the error, and 60 kN only warns.
                If UDL.CurrentPoint.Point_dead < 0 OrElse UDL.CurrentPoint.Point_dead > 99 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_dead < 0 Then
                        newError.Description = "Super dead component of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_dead > 99 Then
                        newError.Description = "Super dead component of point line load should not exceed 99."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPoint.Point_dead > 50.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The value of the super dead component of the point line load number(" + UDL.CurrentPoint.Number.ToString() + ") is greater than 50 kN. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "PointLiveComponent" + UDL.CurrentPoint.Number.ToString() Then
                ' The live point component follows the same rule, and values below 0 get the "less
                ' than 0" text.
                If UDL.CurrentPoint.Point_live < 0 OrElse UDL.CurrentPoint.Point_live > 99 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_live < 0 Then
                        newError.Description = "Live component of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_live > 99 Then
                        newError.Description = "Live component of point line load should not exceed 99."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPoint.Point_live > 50.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The value of the live component of the point line load number(" + UDL.CurrentPoint.Number.ToString() + ") is greater than 50 kN. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "PointWidth" + UDL.CurrentPoint.Number.ToString() Then
                ' Same width rule as for line loads: error outside 0 to 999, warning above 500.
                If UDL.CurrentPoint.Point_b0 < 0 OrElse UDL.CurrentPoint.Point_b0 > 999 Then
                    ' Point width uses the fixed 0 to 999 limits, and the span plays no part.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_b0 < 0 Then
                        newError.Description = "Width of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_b0 > 999 Then
                        newError.Description = "Width of point line load should not exceed 999."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPoint.Point_b0 > 500.0F Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The width of the point line load number(" + UDL.CurrentPoint.Number.ToString() + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "PointLength" + UDL.CurrentPoint.Number.ToString() Then
                ' Length is in mm. The error applies outside 0 to 999, and the warning above 500
                ' up to 999.
                If UDL.CurrentPoint.Point_length < 0 OrElse UDL.CurrentPoint.Point_length > 999 Then
                    ' Example: a length of 1000 gives the "exceed 999" error, with no warning
                    ' added.
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_length < 0 Then
                        newError.Description = "Length of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_length > 999 Then
                        newError.Description = "Length of point line load should not exceed 999."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPoint.Point_length > 500.0F OrElse UDL.CurrentPoint.Point_length < 0 Then
                    Dim newError As New ErrorMessage
                    newError.Description = "The length of the point line load number(" + UDL.CurrentPoint.Number.ToString() + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "PointThickness" + UDL.CurrentPoint.Number.ToString() Then
                ' Thickness hard limits run from 0 to 999 mm, and a value outside them adds only
                ' the error.
                If UDL.CurrentPoint.Point_tf < 0 OrElse UDL.CurrentPoint.Point_tf > 999 Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_tf < 0 Then
                        newError.Description = "Thickness component of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_tf > 999 Then
                        newError.Description = "Thickness component of point line load should not exceed 999."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                ElseIf UDL.CurrentPoint.Point_tf > 100.0F OrElse UDL.CurrentPoint.Point_tf < 20 Then
                    Dim newError As New ErrorMessage
                    ' The text states the typical range rather than a single limit, because a
                    ' thickness that is too small and one that is too large both raise this
                    ' warning.
                    newError.Description = "The finishes thickness of the point load number (" + UDL.CurrentPoint.Number.ToString() + ") is not within the typical range of 20 to 100 (mm). Would you like to proceed?"
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Warning.ToString()
                    newError.Img = MessageManager.warningImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            ElseIf propName = "PointLocation" + UDL.CurrentPoint.Number.ToString() Then
                ' The location uses the same span rule as the line loads, with no warning band.
                Dim sctSpan As Double = stc.Span.Span1 * 1000
                ' This uses the same inclusive span bound as the line loads. With a Span1 of 5, a
                ' location of 5000 passes and 5200 gives the error "should not exceed 5000 mm."
                If UDL.CurrentPoint.Point_location < 0 OrElse UDL.CurrentPoint.Point_location > sctSpan Then
                    Dim newError As New ErrorMessage
                    If UDL.CurrentPoint.Point_location < 0 Then
                        newError.Description = "Location of point line load should not be less than 0."
                    ElseIf UDL.CurrentPoint.Point_location > sctSpan Then
                        newError.Description = "Location of point line load should not exceed " + sctSpan.ToString() + " mm."
                    End If
                    newError.Source = "Point loading"
                    newError.PropertyName = propName
                    newError.Type = ErrorMessage.ErrorType.Error.ToString()
                    newError.Img = MessageManager.errorImg
                    MessageManager.LoadingErrorList.Add(newError)
                End If
            End If
        End If

    End Sub

End Module
