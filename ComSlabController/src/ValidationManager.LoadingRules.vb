' Checks the current project's loading input and records each problem as an ErrorMessage in
' MessageManager.LoadingErrorList. A value outside a hard range is marked Error. A value inside
' the range but above a typical threshold is marked Warning, and its text asks whether to proceed.
' ValidateLoading is the entry point: it checks the uniform loads and the counts of parallel,
' perpendicular and point loads, then runs the three load-table validators and finally the overlap
' check. Each table validator first deletes its own earlier messages by PropertyName prefix, then
' re-checks every load in its collection and then calls its location validator.
' ValidateOverlappingLoads models parallel, point and perpendicular loads as RectangleLoad objects
' and compares them pairwise.
Imports SciaDataProvider
Imports System.Windows.Forms
Imports ComSlabController.MessageManager

Partial Public Module ValidationManager
#Region "All Validation"
    ''' <summary>
    ''' Runs every loading check in a fixed order: uniform loads, then parallel count and table,
    ''' perpendicular count and table, point count and table, and finally overlaps. The uniform-load
    ''' and count checks here only append to LoadingErrorList and never remove anything. Only the
    ''' table validators clear their own earlier entries before adding new ones.
    ''' </summary>
    Private Sub ValidateLoading()
        Dim h_b As Double = 0
        Dim a_b As Double = 0
        Dim b_t As String = ""

        ' The loading alias is used only to pick the message text. The range tests read the same
        ' values through ProjectManager.Project.Loading.
        Dim loading As LorvaraLoading = ProjectManager.Project.Loading

#Region "UDL Validation"

        'ILoad-Ilo
        If ProjectManager.Project.Loading.UDL.ILoad_Ilo < 0 Or ProjectManager.Project.Loading.UDL.ILoad_Ilo > 99 Then
            ' Two-tier rule used for every uniform load: below 0 or above 99 is an Error, and the
            ' ElseIf warning is then skipped. Above 10 up to 99 gives only a Warning. For example,
            ' 12 yields the warning, 120 yields only the "should not exceed 99" error, and exactly
            ' 10 yields nothing because the test is strict.
            Dim errorMessage As New ErrorMessage
            ' The outer condition guarantees that one of these two branches matches, so
            ' Description is always set before the message is added.
            If loading.UDL.ILoad_Ilo < 0 Then
                errorMessage.Description = "Imposed load should not be less than 0."
            ElseIf loading.UDL.ILoad_Ilo > 99 Then
                errorMessage.Description = "Imposed load should not exceed 99."
            End If
            ' Source groups the message and PropertyName identifies the input. The table
            ' validators below delete messages by PropertyName prefix, but none of their prefixes
            ' match the UDL names, so these entries are left in place by them.
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Ilo"
            ' Type holds the enum member name as text ("Error" or "Warning"), and Img takes the
            ' matching icon from MessageManager.
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.ILoad_Ilo > 10 Then
            ' Only records the warning with its question text; nothing in this method stops
            ' validation or asks the user.
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The imposed load is greater than 10kN/m². This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Ilo"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If

        'ILoad-Sfi
        If ProjectManager.Project.Loading.UDL.ILoad_Sfi < 0 Or ProjectManager.Project.Loading.UDL.ILoad_Sfi > 99 Then
            Dim errorMessage As New ErrorMessage
            If loading.UDL.ILoad_Sfi < 0 Then
                errorMessage.Description = "Finishes load should not be less than 0."
            ElseIf loading.UDL.ILoad_Sfi > 99 Then
                errorMessage.Description = "Finishes load should not exceed 99."
            End If
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Sfi"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.ILoad_Sfi > 3 Then
            ' Finishes load uses a lower warning threshold of 3. For example, 3.5 warns and 3
            ' exactly does not.
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The finishes load is greater than 3 kN/m². This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Sfi"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If

        'ILoad-Ilp
        If ProjectManager.Project.Loading.UDL.ILoad_Ilp < 0 Or ProjectManager.Project.Loading.UDL.ILoad_Ilp > 99 Then
            Dim errorMessage As New ErrorMessage
            If loading.UDL.ILoad_Ilp < 0 Then
                errorMessage.Description = "Partitions load should not be less than 0."
            ElseIf loading.UDL.ILoad_Ilp > 99 Then
                errorMessage.Description = "Partitions load should not exceed 99."
            End If
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Ilp"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.ILoad_Ilp > 2 Then
            ' Partitions load warns above 2, the lowest warning threshold of the uniform loads;
            ' 2.5 warns.
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The partions load is greater than 2 kN/m². This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Ilp"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If

        'ILoad-Scs
        If ProjectManager.Project.Loading.UDL.ILoad_Scs < 0 Or ProjectManager.Project.Loading.UDL.ILoad_Scs > 99 Then
            Dim errorMessage As New ErrorMessage
            If loading.UDL.ILoad_Scs < 0 Then
                errorMessage.Description = "Ceiling\service load should not be less than 0."
            ElseIf loading.UDL.ILoad_Scs > 99 Then
                errorMessage.Description = "Ceiling\service load should not exceed 99."
            End If
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Scs"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.ILoad_Scs > 3 Then
            ' Ceiling/services load warns above 3, the same threshold as finishes.
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The ceiling/services load is greater than 3 kN/m². This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "ILoad_Scs"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If

        'ILoad-hs
        If ProjectManager.Project.Loading.UDL.Slab_hs < 0 Or ProjectManager.Project.Loading.UDL.Slab_hs > 999 Then
            ' Screed depth uses wider limits than the loads: Error outside 0 to 999 and Warning
            ' above 100. For example, 120 warns and 1200 errors.
            Dim errorMessage As New ErrorMessage
            If loading.UDL.Slab_hs < 0 Then
                errorMessage.Description = "Screed depth should not be less than 0."
            ElseIf loading.UDL.Slab_hs > 999 Then
                errorMessage.Description = "Screed depth should not exceed 999."
            End If
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "Slab_hs"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.Slab_hs > 100 Then
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The screed depth is greater than 100 mm. This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "Slab_hs"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If

        'ILoad-rho
        If ProjectManager.Project.Loading.UDL.Slab_RhoS < 0 Or ProjectManager.Project.Loading.UDL.Slab_RhoS > 9999 Then
            ' Screed density: Error outside 0 to 9999 and Warning above 2200. For example, 2400
            ' warns and 12000 errors.
            Dim errorMessage As New ErrorMessage
            If loading.UDL.Slab_RhoS < 0 Then
                errorMessage.Description = "Screed density load should not be less than 0."
            ElseIf loading.UDL.Slab_RhoS > 9999 Then
                errorMessage.Description = "Screed density load should not exceed 9999."
            End If
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "Slab_RhoS"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        ElseIf ProjectManager.Project.Loading.UDL.Slab_RhoS > 2200 Then
            Dim errorMessage As New ErrorMessage
            errorMessage.Description = "The screed density is greater than 2200 kg/m3. This is an unusually high value. Would you like to proceed?"
            errorMessage.Source = "UDL loading"
            errorMessage.PropertyName = "Slab_RhoS"
            errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
            errorMessage.Img = MessageManager.warningImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If
#End Region

#Region "Parallel Loading"

        'parallel loading
        If ProjectManager.Project.Loading.NumberOfParralel < 0 Or ProjectManager.Project.Loading.NumberOfParralel > 5 Then
            ' The parallel load count must lie in 0 to 5 and has no warning tier. Its PropertyName
            ' NomberOfParallel does not start with "Parallel", so the cleanup in
            ' validateParallelLoadTable does not remove it.
            Dim errorMessage As New ErrorMessage
            If loading.NumberOfParralel < 0 Then
                errorMessage.Description = "Number of parallel load should not be less than 0."
            ElseIf loading.NumberOfParralel > 5 Then
                errorMessage.Description = "Number of parallel load should not exceed 5."
            End If
            errorMessage.Source = "Parallel loading"
            errorMessage.PropertyName = "NomberOfParallel"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If
        ' Called even when the count is out of range, so per-load messages are still produced for
        ' whatever the ParallelLoads collection holds.
        validateParallelLoadTable()

#End Region

#Region "perpendicular Loading"

        'perpendicular loading
        If ProjectManager.Project.Loading.NumberOfPerpendicular < 0 Or ProjectManager.Project.Loading.NumberOfPerpendicular > 10 Then
            ' The perpendicular count allows up to 10, twice the limit of the parallel and point
            ' counts, with no warning tier.
            Dim errorMessage As New ErrorMessage
            If loading.NumberOfPerpendicular < 0 Then
                errorMessage.Description = "Number of perpendicular load should not be less than 0."
            ElseIf loading.NumberOfPerpendicular > 10 Then
                errorMessage.Description = "Number of perpendicular load should not exceed 10."
            End If
            errorMessage.Source = "Perpendicular loading"
            errorMessage.PropertyName = "NumberOfPerpendicular"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If
        ' Runs regardless of the count result, like the parallel table check above.
        validatePerpendicularLoadTable()
#End Region

#Region "Point Loading"

        'point loading
        If ProjectManager.Project.Loading.NumberOfPoint < 0 Or ProjectManager.Project.Loading.NumberOfPoint > 5 Then
            ' The point load count must lie in 0 to 5, with no warning tier.
            Dim errorMessage As New ErrorMessage
            If loading.NumberOfPoint < 0 Then
                errorMessage.Description = "Number of point load should not be less than 0."
            ElseIf loading.NumberOfPoint > 5 Then
                errorMessage.Description = "Number of point load should not exceed 5."
            End If
            errorMessage.Source = "Point loading"
            errorMessage.PropertyName = "NumberOfPoint"
            errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
            errorMessage.Img = MessageManager.errorImg
            MessageManager.LoadingErrorList.Add(errorMessage)
        End If
        ' Runs regardless of the count result, like the other table checks.
        validatePointLoadTable()
#End Region

        ' Runs last, so its messages follow all per-load ones in the list. Its entries use
        ' PropertyName LoadOverlapping, which no table validator's cleanup prefix matches.
        ValidateOverlappingLoads()

    End Sub

    ''' <summary>
    ''' Validate the parallel load table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub validateParallelLoadTable()
        ' Clear all parallel loading errors from loading error result
        '--------------------------------------------------------------------------------------
        Dim i As Integer = 0
        ' The index advances only when the current item is kept: Remove shifts later items down
        ' one place, so Continue Do re-examines the same index. For [ParallelWidth1, ILoad_Ilo,
        ' ParallelLiveComponent2], i stays 0 while ParallelWidth1 goes, then moves past ILoad_Ilo,
        ' then the last item is removed. Clearing first means repeated calls do not accumulate
        ' duplicate messages.
        Do While i < MessageManager.LoadingErrorList.Count
            Dim errorMessage As ErrorMessage = MessageManager.LoadingErrorList.Item(i)
            ' The prefix test is case-sensitive. It matches the ParallelDeadComponent,
            ' ParallelLiveComponent and ParallelWidth names built below.
            If errorMessage.PropertyName.StartsWith("Parallel") Then
                MessageManager.LoadingErrorList.Remove(errorMessage)
                Continue Do
            End If
            i += 1
        Loop
        '--------------------------------------------------------------------------------------

        For Each pl As ParallelLoad In ProjectManager.Project.Loading.ParallelLoads
            'Super dead component of parallel loading
            If pl.Parallel_dead < 0 Or pl.Parallel_dead > 99 Then
                ' Each load's messages are told apart by appending pl.Number to PropertyName; for
                ' example, load 3's dead component becomes ParallelDeadComponent3. The super dead
                ' component is an Error outside 0 to 99 and a Warning above 15, so 20 warns.
                Dim errorMessage As New ErrorMessage
                If pl.Parallel_dead < 0 Then
                    errorMessage.Description = "Super dead component of parallel load should not be less than 0."
                ElseIf pl.Parallel_dead > 99 Then
                    errorMessage.Description = "Super dead component of parallel load should not exceed 99."
                End If
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelDeadComponent" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Parallel_dead > 15 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the super dead component of the parallel line load number(" + pl.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelDeadComponent" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Live component of parallel loading
            If pl.Parallel_live < 0 Or pl.Parallel_live > 99 Then
                ' The live component uses the same limits as the dead component: Error outside 0
                ' to 99 and Warning above 15.
                Dim errorMessage As New ErrorMessage
                If pl.Parallel_live < 0 Then
                    errorMessage.Description = "Live component of parallel load should not be less than 0."
                ElseIf pl.Parallel_live > 99 Then
                    errorMessage.Description = "Live component of parallel load should not exceed 99."
                End If
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelLiveComponent" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Parallel_live > 15 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the live component of the parallel line load number(" + pl.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelLiveComponent" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Width of parallel loading
            If pl.Parallel_b0 < 0 Or pl.Parallel_b0 > 999 Then
                ' Width: Error outside 0 to 999 and Warning above 500. For example, 600 warns and
                ' 1000 errors.
                Dim errorMessage As New ErrorMessage
                If pl.Parallel_b0 < 0 Then
                    errorMessage.Description = "Width of parallel load should not be less than 0."
                ElseIf pl.Parallel_b0 > 999 Then
                    errorMessage.Description = "Width of parallel load should not exceed 999."
                End If
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelWidth" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Parallel_b0 > 500 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The width of the parallel line load number(" + pl.Number.ToString() + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Parallel loading"
                errorMessage.PropertyName = "ParallelWidth" + pl.Number.ToString()
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

        Next

        'paralllel load location
        validateParallelLoadsLocation()
    End Sub

    ''' <summary>
    ''' Validate the Perpendicular load table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub validatePerpendicularLoadTable()
        ' Clear all perpendicular loading errors from loading error result
        '--------------------------------------------------------------------------------------
        Dim i As Integer = 0
        ' The prefix test ignores case because the names built below mix
        ' "perpendicularDeadComponent" and "perpendicularLiveComponent" with "PerpendicularWidth".
        ' Ignoring case clears all three. The index only advances on a kept item, as in the
        ' parallel cleanup.
        Do While i < MessageManager.LoadingErrorList.Count
            Dim errorMessage As ErrorMessage = MessageManager.LoadingErrorList.Item(i)
            If errorMessage.PropertyName.StartsWith("perpendicular", StringComparison.OrdinalIgnoreCase) Then
                MessageManager.LoadingErrorList.Remove(errorMessage)
                Continue Do
            End If
            i += 1
        Loop
        '--------------------------------------------------------------------------------------

        For Each pal As PerpendicularLoad In ProjectManager.Project.Loading.PerpendicularLoads
            ' Built once and reused in every PropertyName and in most message texts for this load.
            Dim number As String = pal.Number.ToString()

            'Super dead component of perpendicular loading
            If pal.Perpendicular_dead < 0 Or pal.Perpendicular_dead > 99 Then
                ' Same limits as the parallel loads: Error outside 0 to 99 and Warning above 15
                ' for the dead component.
                Dim errorMessage As New ErrorMessage
                If pal.Perpendicular_dead < 0 Then
                    errorMessage.Description = "Super dead component of perpendicular line load should not be less than 0."
                ElseIf pal.Perpendicular_dead > 99 Then
                    errorMessage.Description = "Super dead component of perpendicular line load should not exceed 99."
                End If
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "perpendicularDeadComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pal.Perpendicular_dead > 15 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the super dead component of the perpendicular line load number(" + pal.Number.ToString() + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "perpendicularDeadComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Live component of perpendicular loading
            If pal.Perpendicular_live < 0 Or pal.Perpendicular_live > 99 Then
                ' Live component: Error outside 0 to 99 and Warning above 15.
                Dim errorMessage As New ErrorMessage
                If pal.Perpendicular_live < 0 Then
                    errorMessage.Description = "Live component of perpendicular line load should not be less than 0."
                ElseIf pal.Perpendicular_live > 99 Then
                    errorMessage.Description = "Live component of perpendicular line load should not exceed 99."
                End If
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "perpendicularLiveComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pal.Perpendicular_live > 15 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the live component of the perpendicular line load number(" + number + ") is greater than 15 kN/m. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "perpendicularLiveComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Width of perpendicular loading
            If pal.Perpendicular_b0 < 0 Or pal.Perpendicular_b0 > 999 Then
                ' Width: Error outside 0 to 999 and Warning above 500.
                Dim errorMessage As New ErrorMessage
                If pal.Perpendicular_b0 < 0 Then
                    errorMessage.Description = "Width of perpendicular line load should not be less than 0."
                ElseIf pal.Perpendicular_b0 > 999 Then
                    errorMessage.Description = "Width of perpendicular line load should not exceed 999."
                End If
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "PerpendicularWidth" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pal.Perpendicular_b0 > 500 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The width of the perpendicular line load number(" + number + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Perpendicular loading"
                errorMessage.PropertyName = "PerpendicularWidth" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

        Next

        'perpendicular load location
        validatePerpendicularLoadsLocation()
    End Sub

    ''' <summary>
    ''' Validate the point load table
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub validatePointLoadTable()
        ' Clear all Point loading errors from loading error result
        '--------------------------------------------------------------------------------------
        Dim i As Integer = 0
        ' The case-insensitive prefix clears PointDeadComponent, PointLiveComponent, PointWidth
        ' and PointThickness entries, and both spellings of the length name ("pointLength" and
        ' "PointLength") used below.
        Do While i < MessageManager.LoadingErrorList.Count
            Dim errorMessage As ErrorMessage = MessageManager.LoadingErrorList.Item(i)
            If errorMessage.PropertyName.StartsWith("Point", StringComparison.OrdinalIgnoreCase) Then
                MessageManager.LoadingErrorList.Remove(errorMessage)
                Continue Do
            End If
            i += 1
        Loop
        '--------------------------------------------------------------------------------------

        For Each pl As PointLoading In ProjectManager.Project.Loading.PointLoads
            Dim number As String = pl.Number.ToString()

            'Super dead component of point load
            If pl.Point_dead < 0 Or pl.Point_dead > 99 Then
                ' Point loads allow higher magnitudes before warning: Error outside 0 to 99 and
                ' Warning above 50. For example, 60 warns.
                Dim errorMessage As New ErrorMessage
                If pl.Point_dead < 0 Then
                    errorMessage.Description = "Super dead of point load component should not be less than 0."
                ElseIf pl.Point_dead > 99 Then
                    errorMessage.Description = "Super dead of point load component should not exceed 99."
                End If
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointDeadComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Point_dead > 50 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the super dead component of the point line load number(" + number + ") is greater than 50 kN. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointDeadComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Live component of point loading
            If pl.Point_live < 0 Or pl.Point_live > 99 Then
                ' Live component: Error outside 0 to 99 and Warning above 50.
                Dim errorMessage As New ErrorMessage
                If pl.Point_live < 0 Then
                    errorMessage.Description = "Live component of point load should not be less than 0."
                ElseIf pl.Point_live > 99 Then
                    errorMessage.Description = "Live component of point load should not exceed 99."
                End If
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointLiveComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Point_live > 50 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The value of the live component of the point line load number(" + number + ") is greater than 50 kN. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointLiveComponent" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Width of point loading
            If pl.Point_b0 < 0 Or pl.Point_b0 > 999 Then
                ' Width: Error outside 0 to 999 and Warning above 500, as for the line loads.
                Dim errorMessage As New ErrorMessage
                If pl.Point_b0 < 0 Then
                    errorMessage.Description = "Width of point load should not be less than 0."
                ElseIf pl.Point_b0 > 999 Then
                    errorMessage.Description = "Width of point load should not exceed 999."
                End If
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointWidth" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Point_b0 > 500 Then
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The width of the point line load number(" + number + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointWidth" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Length of point loading
            If pl.Point_length < 0 Or pl.Point_length > 999 Then
                ' Length: Error outside 0 to 999. The error uses PropertyName "pointLength" while
                ' the warning uses "PointLength", and both are removed by the case-insensitive
                ' cleanup.
                Dim errorMessage As New ErrorMessage
                If pl.Point_length < 0 Then
                    errorMessage.Description = "Length of point load should not be less than 0."
                ElseIf pl.Point_length > 999 Then
                    errorMessage.Description = "Length of point load should not exceed 999."
                End If
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "pointLength" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            ElseIf pl.Point_length > 500 Or pl.Point_length < 0 Then
                ' Reached for lengths above 500 up to 999; for example, 750 gives this warning.
                Dim errorMessage As New ErrorMessage
                errorMessage.Description = "The length of the point line load number(" + number + ") is greater than 500 mm. This is an unusually high value. Would you like to proceed?"
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointLength" + number
                errorMessage.Type = ErrorMessage.ErrorType.Warning.ToString()
                errorMessage.Img = MessageManager.warningImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

            'Thickness of point loading
            If pl.Point_tf < 0 Or pl.Point_tf > 999 Then
                ' Thickness has only the hard range of 0 to 999, with no warning tier.
                Dim errorMessage As New ErrorMessage
                If pl.Point_tf < 0 Then
                    errorMessage.Description = "Thickness component of point load should not be less than 0."
                ElseIf pl.Point_tf > 999 Then
                    errorMessage.Description = "Thickness component of point load should not exceed 999."
                End If
                errorMessage.Source = "Point loading"
                errorMessage.PropertyName = "PointThickness" + number
                errorMessage.Type = ErrorMessage.ErrorType.Error.ToString()
                errorMessage.Img = MessageManager.errorImg
                MessageManager.LoadingErrorList.Add(errorMessage)
            End If

        Next

        'Point Load location 
        validatePointLoadsLocation()
    End Sub

    ''' <summary>
    ''' Does nothing when all three load collections are empty. Otherwise it adds a blanket warning
    ''' if perpendicular loads coexist with parallel or point loads, then builds one RectangleLoad
    ''' per load and compares every pair once. An Error is reported for each intersecting pair from
    ''' the same family (perpendicular with perpendicular, or parallel/point with parallel/point)
    ''' unless ExactMach holds for the pair.
    ''' </summary>
    Private Sub ValidateOverlappingLoads()
        If ProjectManager.Project.Loading.ParallelLoads.Count > 0 Or ProjectManager.Project.Loading.PointLoads.Count > 0 Or ProjectManager.Project.Loading.PerpendicularLoads.Count > 0 Then
            ' loadMax ends as the largest width (b0) among parallel and point loads. It sets the
            ' common centre line of their rectangles below.
            Dim loadMax As Single = 0.0
            Dim spanMax As Single = 0.0
            '1. Calculate maximum of parallel and point load and maximum span
            '1.1. get maximum value of parallel and point loading
            If ProjectManager.Project.ComdeckStructure.Span.SpanType = 2 Then
                ' For SpanType 2, spanMax is the larger of the two spans times 1000; for example,
                ' Span1 3.2 and Span2 4.0 give 4000. Otherwise it is Span1 times 1000.
                spanMax = Math.Max(ProjectManager.Project.ComdeckStructure.Span.Span1 * 1000, ProjectManager.Project.ComdeckStructure.Span.Span2 * 1000)
            Else
                spanMax = ProjectManager.Project.ComdeckStructure.Span.Span1 * 1000
            End If

            ' Copies of the collections, so the sorts below do not reorder the project's own load
            ' lists.
            Dim parallelL As New List(Of ParallelLoad)(ProjectManager.Project.Loading.ParallelLoads)
            Dim pointL As New List(Of PointLoading)(ProjectManager.Project.Loading.PointLoads)

            ' The count guard keeps Item(0) from being read on an empty list. The comparer swaps
            ' its arguments to sort descending, so widths 150, 400 and 250 sort to 400, 250, 150,
            ' and Item(0) holds the widest.
            If ProjectManager.Project.Loading.ParallelLoads.Count > 0 Then
                parallelL.Sort(Function(loadItem1 As ParallelLoad, loadItem2 As ParallelLoad) loadItem2.Parallel_b0.CompareTo(loadItem1.Parallel_b0))
                loadMax = Math.Max(loadMax, parallelL.Item(0).Parallel_b0)
            End If
            If ProjectManager.Project.Loading.PointLoads.Count > 0 Then
                ' Same descending sort for point loads. Math.Max keeps whichever family has the
                ' wider load.
                pointL.Sort(Function(loadItem1 As PointLoading, loadItem2 As PointLoading) loadItem2.Point_b0.CompareTo(loadItem1.Point_b0))
                loadMax = Math.Max(loadMax, pointL.Item(0).Point_b0)
            End If
            ' Falls back to 1000 when there are no parallel or point loads or every width is 0.
            ' This gives a centre line of 500.
            If loadMax = 0.0 Then loadMax = 1000
            '1.3. Show warning in case of overlapping perpendicular and parallel/point loading
            If ProjectManager.Project.Loading.PerpendicularLoads.Count > 0 And (ProjectManager.Project.Loading.ParallelLoads.Count + ProjectManager.Project.Loading.PointLoads.Count > 0) Then

                ' Added whenever both kinds of load exist, whatever their positions. It comes in
                ' addition to any pair errors found below.
                Dim lError As New ErrorMessage
                lError.Description = "The combined effect of perpendicular loads which overlap parallel or point loads is not checked for punching shear"
                lError.Type = ErrorMessage.ErrorType.Warning.ToString()
                lError.Source = "Perpendicular Loading"
                lError.Img = warningImg
                lError.PropertyName = "LoadOverlapping"
                LoadingErrorList.Add(lError)
            End If

            'Create loads 
            Dim loadList As New List(Of RectangleLoad)

            '1.2 Create list of rectangles representing point and parallel loading
            For Each pdl In ProjectManager.Project.Loading.ParallelLoads
                ' Parallel rectangles keep their own number. The two middle values are loadMax/2
                ' plus and minus half the width. For example, loadMax 400 and b0 200 give 300 and
                ' 100, so every parallel and point width band is centred on loadMax/2. The last
                ' two values are the load's start and end.
                loadList.Add(New RectangleLoad(pdl.Number, (loadMax / 2) + (pdl.Parallel_b0 / 2), (loadMax / 2) - (pdl.Parallel_b0 / 2), pdl.Parallel_loadStart, pdl.Parallel_loadEnd))
            Next
            For Each ppl In ProjectManager.Project.Loading.PointLoads
                ' Point loads are tagged by adding 1000, so point 2 becomes 1002. Their extent is
                ' location ± length/2; for example, location 1500 and length 200 give 1400 to
                ' 1600.
                loadList.Add(New RectangleLoad(ppl.Number + 1000, (loadMax / 2) + (ppl.Point_b0 / 2), (loadMax / 2) - (ppl.Point_b0 / 2), ppl.Point_location - (ppl.Point_length / 2), ppl.Point_location + (ppl.Point_length / 2)))
            Next
            For Each lppl In ProjectManager.Project.Loading.PerpendicularLoads
                ' Perpendicular loads are tagged by adding 2000 and get 0 for both middle values.
                ' Division binds before subtraction, so the extent is Perpendicular_x ± b0/2; for
                ' example, x 2000 and b0 300 give 1850 to 2150.
                loadList.Add(New RectangleLoad(lppl.Number + 2000, 0, 0, lppl.Perpendicular_x - lppl.Perpendicular_b0 / 2, lppl.Perpendicular_x + lppl.Perpendicular_b0 / 2))
            Next
            ' iLoad2 starts after iLoad1, so each unordered pair is compared once and no load with
            ' itself. For example, 5 loads give 10 comparisons.
            For iLoad1 As Integer = 0 To loadList.Count - 1
                For iLoad2 As Integer = iLoad1 + 1 To loadList.Count - 1
                    ' Skips pairs where one tag is above 2000 and the other below 2000, i.e. a
                    ' perpendicular load against a parallel or point load; for example, 1002 with
                    ' 2001. Such pairs are covered only by the blanket warning. The pairs 2001
                    ' with 2003, and 3 with 1002, are compared.
                    If (loadList.Item(iLoad1).No > 2000 Or loadList.Item(iLoad2).No > 2000) And (loadList.Item(iLoad1).No < 2000 Or loadList.Item(iLoad2).No < 2000) Then
                        Continue For
                    Else
                        ' A pair counts as overlapping only if Intersects is true and the
                        ' Intersection also has a non-zero Area.
                        If loadList.Item(iLoad1).Intersects(loadList.Item(iLoad2)) And Not loadList.Item(iLoad1).Intersection(loadList.Item(iLoad2)).Area() = 0.0 Then
                            ' Mixed pairs were skipped above, so if either tag exceeds 2000 then
                            ' both loads are perpendicular.
                            If loadList.Item(iLoad1).No > 2000 Or loadList.Item(iLoad2).No > 2000 Then
                                ' Pairs for which ExactMach returns True are not reported.
                                If Not loadList.Item(iLoad1).ExactMach(loadList.Item(iLoad2)) Then
                                    Dim lError As New ErrorMessage
                                    ' Subtracting 2000 restores the user's numbers: tags 2001 and
                                    ' 2003 read as "Perpendicular load 1 overlaps with
                                    ' Perpendicular load 3".
                                    lError.Description = String.Format("Perpendicular load {0} overlaps with Perpendicular load {1}", (loadList.Item(iLoad1).No - 2000).ToString(), (loadList.Item(iLoad2).No - 2000).ToString())
                                    lError.Type = ErrorMessage.ErrorType.Error.ToString()
                                    lError.Source = "Perpendicular Loading"
                                    lError.Img = errorImg
                                    lError.PropertyName = "LoadOverlapping"
                                    LoadingErrorList.Add(lError)
                                End If
                            Else

                                If Not loadList.Item(iLoad1).ExactMach(loadList.Item(iLoad2)) Then
                                    Dim loadType1 As String = String.Empty
                                    Dim loadType2 As String = String.Empty
                                    Dim number1 As String = String.Empty
                                    Dim number2 As String = String.Empty

                                    ' Decodes the tag: below 1000 is a parallel load with its
                                    ' number unchanged, otherwise a point load minus 1000. For
                                    ' example, 1002 becomes Point 2.
                                    If loadList.Item(iLoad1).No < 1000 Then
                                        loadType1 = "Parallel"
                                        number1 = loadList.Item(iLoad1).No.ToString()
                                    Else
                                        loadType1 = "Point"
                                        number1 = (loadList.Item(iLoad1).No - 1000).ToString()
                                    End If

                                    ' The same decoding for the second load of the pair, so mixed
                                    ' parallel/point pairs are named correctly in either order.
                                    If loadList.Item(iLoad2).No < 1000 Then
                                        loadType2 = "Parallel"
                                        number2 = loadList.Item(iLoad2).No.ToString()
                                    Else
                                        loadType2 = "Point"
                                        number2 = (loadList.Item(iLoad2).No - 1000).ToString()
                                    End If

                                    Dim lError As New ErrorMessage
                                    ' For example, tags 1 and 1002 produce "Parallel load 1
                                    ' overlaps with Point load 2".
                                    lError.Description = String.Format("{0} load {1} overlaps with {2} load {3}", loadType1, number1, loadType2, number2)
                                    lError.Type = ErrorMessage.ErrorType.Error.ToString()
                                    lError.Source = "Parrallel/Point Loading"
                                    lError.Img = errorImg
                                    ' Every overlap message shares PropertyName LoadOverlapping,
                                    ' so one call adds a separate entry for each overlapping pair.
                                    lError.PropertyName = "LoadOverlapping"
                                    LoadingErrorList.Add(lError)
                                End If
                            End If
                        End If
                    End If
                Next
            Next

        End If
    End Sub
#End Region
End Module
