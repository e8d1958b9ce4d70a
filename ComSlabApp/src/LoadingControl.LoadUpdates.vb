' Binds the load collections of the shared `loading` object to three grids, writes the uniform
' load text boxes into loading.UDL, and grows or shrinks the parallel, perpendicular and point
' load lists when their count boxes change. Key presses filter input. Pressing Enter in a count
' box calls Txt_ValueChanged directly. That handler stores the value and calls the matching
' Update*Load method, which adds or removes items at the end of the list, revalidates, rebinds the
' grid and recolours its rows. It then raises RepaintLoad and Clearresult. Hover, focus and cell
' activation handlers raise ShowMessage with help text for the field in question.
Imports ComSlabController
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports ComSlabController.UnitsManager.SIUnits

Partial Public Class LoadingControl
    Inherits System.Windows.Forms.UserControl


    'Sub to initialise the perpendicular load table
    Private Sub InitPerpendicular()

        ' textboxes for init data
        numberOfPerpendicularLoadingTxt.Text = loading.PerpendicularLoads.Count

        ' Grid for init data
        perpendicularLoadsGrid.DataSource = loading.PerpendicularLoads
        ' The grid creates its columns from the data source, so binding has to come first. Only
        ' then can the layout code below find the "Number" column by key and the other columns by
        ' position.
        perpendicularLoadsGrid.DataBind()
        With perpendicularLoadsGrid
            .BeginInit()
            ' Number is assigned by UpdatePerpendicularLoad as the item's position plus one, so it
            ' is read-only to keep the numbering in step with the list.
            .DisplayLayout.Bands(0).Columns("Number").CellActivation = Activation.NoEdit
            ' The RowLayoutColumnInfo label sizes set below are settings for this row-layout mode,
            ' so the style is set before them.
            .DisplayLayout.Bands(0).RowLayoutStyle = RowLayoutStyle.ColumnLayout

            ' Lets the user drag column header labels wider or taller.
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Override.AllowRowLayoutLabelSizing = RowLayoutSizing.Both


            ' Columns are addressed by position 0 to 5, so the bound perpendicular load type must
            ' expose at least six columns. Each label gets a 1 by 1 minimum so it can be shrunk,
            ' and a preferred and actual height of 30 with a width component of 0.
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.perpendicularLoadsGrid.DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            ' Closes the BeginInit batch so that all the layout changes above are applied
            ' together.
            .EndInit()
        End With

        ' Row colours are set after binding because the rows only exist once the grid is bound.
        ShowPerLoadColors()

    End Sub

   'Sub to initialise the point load table
    Private Sub InitPointLoad()

        ' The count box starts from the existing number of point loads, so UpdatePointLoad later
        ' computes its change against this value.
        With numberOfpointLoadTxt
            .Text = loading.PointLoads.Count

        End With

        With PointLoadGrid
            .DataSource = loading.PointLoads
            .DataBind()
            ' Same order as InitPerpendicular: bind first so the columns exist, then adjust the
            ' layout inside BeginInit/EndInit.
            .BeginInit()
            'editing purpose
            .DisplayLayout.Bands(0).Columns("Number").CellActivation = Activation.NoEdit
            .DisplayLayout.Bands(0).RowLayoutStyle = RowLayoutStyle.ColumnLayout

            Me.PointLoadGrid.DisplayLayout.Bands(0).Override.AllowRowLayoutLabelSizing = RowLayoutSizing.Both

            ' The point load grid sizes seven label columns (0 to 6), one more than the
            ' perpendicular grid, so the point load type must expose at least seven columns.
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(0).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(1).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(2).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(3).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            Me.PointLoadGrid.DisplayLayout.Bands(0).Columns(4).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            .DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            .DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            .DisplayLayout.Bands(0).Columns(5).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)

            .DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.MinimumLabelSize = New System.Drawing.Size(1, 1)
            .DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(0, 30)
            .DisplayLayout.Bands(0).Columns(6).RowLayoutColumnInfo.ActualLabelSize = New System.Drawing.Size(0, 30)
            .EndInit()

        End With
        
        ' Applies point_ColorList to the freshly bound rows.
        ShowPointLoadColors()
    End Sub

    'Sub to handle the UDL control box. 
    Private Sub Txt_ValueChanged(sender As Object, e As System.EventArgs)
        ' Nothing is stored while no loading object is attached.
        If Not loading Is Nothing Then
            ' A lone "." is treated as an unfinished decimal and ignored until more is typed.
            If sender.Text = "." Then
                Return
            End If

            ' validation: if any of UDL fields is empty, display error message and set focus to the text so that the user can type in again.
            If (sender Is imposedTxt OrElse sender Is ceilingServiceTxt OrElse sender Is partitionTxt OrElse _
                sender Is screedDensityTxt OrElse sender Is screedDepthTxt) OrElse sender Is finishesTxt Then
                ' The six uniform load boxes are cast to UltraTextEditor. An empty box shows a
                ' message and takes the focus back. loading.UDL keeps its old value, and
                ' Clearresult is not raised.
                Dim txt As Infragistics.Win.UltraWinEditors.UltraTextEditor = DirectCast(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)
                If txt.Text = "." Or txt.Text = "" Then
                    MsgBox("Please enter a value for this field")
                    txt.Focus()
                    Exit Sub
                End If
            End If

            ' do the actual clearing and updating
            If sender Is imposedTxt Then
                ' If parsing fails (for example "1.2.3"), the previous UDL value is kept and the
                ' handler exits before Clearresult. The same pattern is used for each of the six
                ' fields below. Double.Parse follows the current culture's decimal separator.
                Try
                    loading.UDL.ILoad_Ilo = Double.Parse(imposedTxt.Text)
                Catch ex As Exception

                    Exit Sub
                End Try

            ElseIf sender Is ceilingServiceTxt Then
                Try
                    loading.UDL.ILoad_Scs = Double.Parse(ceilingServiceTxt.Text)

                Catch ex As Exception

                    Exit Sub
                End Try
            ElseIf sender Is partitionTxt Then
                Try

                    loading.UDL.ILoad_Ilp = Double.Parse(partitionTxt.Text)
                Catch ex As Exception

                    Exit Sub
                End Try

            ElseIf sender Is screedDensityTxt Then
                Try
                    loading.UDL.Slab_RhoS = Double.Parse(screedDensityTxt.Text)
                Catch ex As Exception

                    Exit Sub
                End Try

            ElseIf sender Is screedDepthTxt Then
                Try

                    loading.UDL.Slab_hs = Double.Parse(screedDepthTxt.Text)
                Catch ex As Exception

                    Exit Sub
                End Try

            ElseIf sender Is finishesTxt Then
                Try
                    loading.UDL.ILoad_Sfi = Double.Parse(finishesTxt.Text)
                Catch ex As Exception

                    Exit Sub
                End Try

            ElseIf sender Is NumberOfParallelLoadsTxt Then
                ' Parallel load counts must lie between 0 and 5. A value outside that range, such
                ' as 7, puts the stored NumberOfParralel back into the box and exits without
                ' repaint or clearing.
                Dim value As Integer = Utilities.ToInteger(NumberOfParallelLoadsTxt.Text)
                If (value > 5) OrElse (value < 0) Then

                    NumberOfParallelLoadsTxt.Text = loading.NumberOfParralel
                    Exit Sub

                Else
                    ' updateParallelLoad reads the count again from the text box rather than from
                    ' value, so the box and NumberOfParralel must agree at this point.
                    loading.NumberOfParralel = value
                    If (loading.NumberOfParralel <= 5) AndAlso (loading.NumberOfParralel >= 0) Then
                        Call updateParallelLoad()
                    End If
                    RaiseEvent RepaintLoad()

                End If

            ElseIf (sender Is numberOfPerpendicularLoadingTxt) Then
                ' Perpendicular loads allow up to 10. An out-of-range entry restores the stored
                ' NumberOfPerpendicular.
                Dim value As Integer = Utilities.ToInteger(numberOfPerpendicularLoadingTxt.Text)
                If (value > 10) OrElse (value < 0) Then
                    numberOfPerpendicularLoadingTxt.Text = loading.NumberOfPerpendicular
                    Exit Sub

                Else
                    loading.NumberOfPerpendicular = value
                    If (loading.NumberOfPerpendicular <= 10) AndAlso (loading.NumberOfPerpendicular >= 0) Then
                        Call UpdatePerpendicularLoad()

                    End If
                    RaiseEvent RepaintLoad()

                End If
            ElseIf sender Is numberOfpointLoadTxt Then
                ' Point loads allow up to 5. An out-of-range entry restores the stored
                ' NumberOfPoint.
                Dim value As Integer = Utilities.ToInteger(numberOfpointLoadTxt.Text)
                If (value > 5) OrElse (value < 0) Then
                    numberOfpointLoadTxt.Text = loading.NumberOfPoint
                    Exit Sub
                Else
                    loading.NumberOfPoint = value

                    If (loading.NumberOfPoint <= 5) AndAlso (loading.NumberOfPoint >= 0) Then
                        Call UpdatePointLoad()

                    End If
                    RaiseEvent RepaintLoad()
                End If
            End If
            ' Reached only when no early exit was taken: after a successfully parsed UDL value, an
            ' accepted count, or a sender not listed above.
            RaiseEvent Clearresult()

        End If
    End Sub
    'Sub to update parallel load data 
    Private Sub updateParallelLoad()
        'textbox
        Dim NewCount As Integer = Utilities.ToInteger(NumberOfParallelLoadsTxt.Text)
        ' Example: the list holds 3 loads and the box says 5, so CountChange is 2 and two loads
        ' numbered 4 and 5 are added. If the box says 1, the last two are removed. If it equals
        ' the current count, no item changes and validation is skipped, but the grid is still
        ' rebound.
        Dim CountChange = NewCount - loading.ParallelLoads.Count
        'backing data update
        If CountChange > 0 Then
            For counter As Integer = 1 To CountChange

                Dim newload As New ParallelLoad
                ' The number is taken from the count before Add, so new items continue the run
                ' 1..n, provided the existing items are numbered that way.
                newload.Number = loading.ParallelLoads.Count + 1
                loading.ParallelLoads.Add(newload)
            Next
            ValidationManager.validateParallelLoadTable()

        ElseIf CountChange < 0 Then
            For counter As Integer = 1 To Math.Abs(CountChange)
                ' Removing from the end leaves the surviving loads with unchanged numbers and
                ' properties.
                loading.ParallelLoads.RemoveAt(loading.ParallelLoads.Count - 1)
            Next
            ValidationManager.validateParallelLoadTable()
        End If

        'grid data update
        parallelLoadingGrid.DataSource = loading.ParallelLoads
        ' Rebinding makes the grid show the rows that were just added or removed.
        parallelLoadingGrid.DataBind()

        ShowParaLoadColors()
    End Sub
    'Sub to show the Parallel load color 
    Private Sub ShowParaLoadColors()
        ' Row i is coloured from parallel_ColorList(i), so the list needs at least as many entries
        ' as there can be rows (up to 5).
        For counter As Integer = 0 To Me.parallelLoadingGrid.Rows.Count - 1
            Me.parallelLoadingGrid.Rows(counter).Cells("Color").Appearance.BackColor = parallel_ColorList(counter)
        Next
    End Sub

    'Sub to show the Perpendicular load color 
    Private Sub ShowPerLoadColors()
        ' Indexed by row position like the parallel colours. perp_ColorList needs an entry for
        ' each of up to 10 rows.
        For counter As Integer = 0 To Me.perpendicularLoadsGrid.Rows.Count - 1
            Me.perpendicularLoadsGrid.Rows(counter).Cells("Color").Appearance.BackColor = perp_ColorList(counter)
        Next
    End Sub

    'Sub to show the Point Load color 
    Private Sub ShowPointLoadColors()
        ' point_ColorList needs an entry for each of up to 5 point load rows.
        For counter As Integer = 0 To Me.PointLoadGrid.Rows.Count - 1
            Me.PointLoadGrid.Rows(counter).Cells("Color").Appearance.BackColor = point_ColorList(counter)
        Next
    End Sub
    'Sub to update perpendicular load data
    Private Sub UpdatePerpendicularLoad()
        'textbox
        Dim NewCount As Integer = Utilities.ToInteger(numberOfPerpendicularLoadingTxt.Text)
        ' Same add-at-end or remove-from-end scheme as updateParallelLoad. Example: going from 10
        ' to 8 removes loads 9 and 10.
        Dim CountChange = NewCount - loading.PerpendicularLoads.Count
        'backing data update
        If CountChange > 0 Then

            For counter As Integer = 1 To CountChange
                Dim newload As New PerpendicularLoad
                newload.Number = loading.PerpendicularLoads.Count + 1
                loading.PerpendicularLoads.Add(newload)
            Next
            ' Validation runs only when the list actually changed size.
            ValidationManager.validatePerpendicularLoadTable()

        ElseIf CountChange < 0 Then
            For counter As Integer = 1 To Math.Abs(CountChange)
                loading.PerpendicularLoads.RemoveAt(loading.PerpendicularLoads.Count - 1)
            Next
            ValidationManager.validatePerpendicularLoadTable()

        End If

        'grid update
        perpendicularLoadsGrid.DataSource = loading.PerpendicularLoads
        perpendicularLoadsGrid.DataBind()
        ' Recolours after rebinding, because rebinding recreates the rows.
        ShowPerLoadColors()
    End Sub

    'Sub to update point load data
    Private Sub UpdatePointLoad()
        'textbox
        Dim NewCount As Integer = Utilities.ToInteger(numberOfpointLoadTxt.Text)
        ' Same scheme as the other two update methods, applied to PointLoads and PointLoading
        ' items.
        Dim CountChange = NewCount - loading.PointLoads.Count
        'backing data update
        If CountChange > 0 Then

            For counter As Integer = 1 To CountChange
                Dim newload As New PointLoading
                newload.Number = loading.PointLoads.Count + 1
                loading.PointLoads.Add(newload)
            Next
            ValidationManager.validatePointLoadTable()

        ElseIf CountChange < 0 Then
            For counter As Integer = 1 To Math.Abs(CountChange)
                loading.PointLoads.RemoveAt(loading.PointLoads.Count - 1)
            Next
            ValidationManager.validatePointLoadTable()
        End If

        'grid update
        PointLoadGrid.DataSource = loading.PointLoads
        ' Rebinding refreshes the point grid before its colours are reapplied.
        PointLoadGrid.DataBind()
        ShowPointLoadColors()
       
    End Sub

  
   
    ''' <summary>
    ''' Shared by all three grids. When a cell is cleared, its value is set to 0 so the bound
    ''' property never receives empty text.
    ''' </summary>
    Private Sub parallelLoadingGrid_CellChange(sender As System.Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles parallelLoadingGrid.CellChange, PointLoadGrid.CellChange, perpendicularLoadsGrid.CellChange
        Dim changedCell As UltraGridCell = e.Cell
        If changedCell.Text = "" Then
            changedCell.Value = 0
        End If
    End Sub

    Private Sub Text_KeyPress(sender As Object, e As KeyPressEventArgs) Handles screedDensityTxt.KeyPress, screedDepthTxt.KeyPress, imposedTxt.KeyPress, partitionTxt.KeyPress, ceilingServiceTxt.KeyPress, finishesTxt.KeyPress, parallelLoadingGrid.KeyPress, NumberOfParallelLoadsTxt.KeyPress, numberOfPerpendicularLoadingTxt.KeyPress, numberOfpointLoadTxt.KeyPress, PointLoadGrid.KeyPress, perpendicularLoadsGrid.KeyPress

        ' Digits are passed through to the control unchanged.
        If Char.IsDigit(e.KeyChar) Then
            'do nothing

        ElseIf (e.KeyChar = ControlChars.Cr) Then
            ' Enter in one of the three count boxes applies the new count at once. Enter in any
            ' other control is neither applied here nor blocked.
            If (sender Is NumberOfParallelLoadsTxt) Or (sender Is numberOfPerpendicularLoadingTxt) Or (sender Is numberOfpointLoadTxt) Then
                Txt_ValueChanged(sender, Nothing)

            End If

        ElseIf (e.KeyChar <> ControlChars.Back) And (e.KeyChar <> "."c) Then
            ' Every other character except backspace and "." is swallowed. That includes letters
            ' and the minus sign, so negative values cannot be typed.
            e.Handled = True

        End If

    End Sub
    ''' <summary>
    ''' Runs on both hover and focus, so keyboard users also see the help text. Fields without help
    ''' raise ShowMessage with an empty string.
    ''' </summary>
    Private Sub ControlsMouseEnter(sender As Object, e As EventArgs) Handles screedDensityTxt.MouseEnter, screedDensityTxt.Enter, screedDepthTxt.MouseEnter, screedDepthTxt.Enter, imposedTxt.MouseEnter, imposedTxt.Enter, partitionTxt.MouseEnter, partitionTxt.Enter, ceilingServiceTxt.MouseEnter, ceilingServiceTxt.Enter, finishesTxt.MouseEnter, finishesTxt.Enter, NumberOfParallelLoadsTxt.MouseEnter, NumberOfParallelLoadsTxt.Enter, numberOfPerpendicularLoadingTxt.MouseEnter, numberOfPerpendicularLoadingTxt.Enter, numberOfpointLoadTxt.MouseEnter, numberOfpointLoadTxt.Enter

        Dim msg As String = ""

        If sender Is imposedTxt Then
            ' The imposed load note is produced only when both the design code name and the locale
            ' name match. Otherwise msg stays empty.
            If ProjectManager.CurrentDesignCode.Name = "AS/NZS 2327" And ProjectManager.CurrentLocal.Name = "Australia" Then
                msg = "A Stage 2 construction load of 5kN/m2 is considered as well as Stage 3 (pouring of concrete). " & _
                "A moving Point Load is not considered. An independent check may be required."
            End If


        ElseIf sender Is finishesTxt Then
            msg = ""

        ElseIf sender Is partitionTxt Then
            msg = ""

        ElseIf sender Is ceilingServiceTxt Then
            msg = ""


        ElseIf sender Is screedDepthTxt Then
            ' The messages carry HTML-style tags (bold, font size, line break) for the control
            ' that displays ShowMessage text.
            msg = "<b><font size='4'>Screed depth:</font></b><br/>• Screed is taken to be non-combustible " & _
            "and therefore included in the minimum insulation thickness check for the fire condition"


        ElseIf sender Is screedDensityTxt Then
            msg = "<b><font size='4'>Screed Density:</font></b><br/>• " & _
            "Typically between 1800 and 2200"


        ElseIf sender Is NumberOfParallelLoadsTxt Then
            msg = ""


        ElseIf sender Is numberOfPerpendicularLoadingTxt Then
            msg = ""

        ElseIf sender Is numberOfpointLoadTxt Then
            msg = ""

        End If

        RaiseEvent ShowMessage(msg)
    End Sub

    Private Sub parallelLoadingGrid_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles parallelLoadingGrid.MouseEnterElement
        Dim msg As String = ""
        ' GetContext looks for a cell in the element under the pointer. If there is none, the
        ' header's column key is used instead. Over any other element, no message is raised.
        Dim cell As Infragistics.Win.UltraWinGrid.UltraGridCell = e.Element.GetContext(GetType(Infragistics.Win.UltraWinGrid.UltraGridCell))
        If Not (cell Is Nothing) Then
            showParallelLoadMsgs(cell.Column.Key)
        Else
            Dim hdr As Infragistics.Win.UltraWinGrid.ColumnHeader = e.Element.GetContext(GetType(Infragistics.Win.UltraWinGrid.ColumnHeader))
            If Not (hdr Is Nothing) Then
                showParallelLoadMsgs(hdr.Column.Key)
            Else
                'just dont bother
            End If

        End If


    End Sub
    ''' <summary>
    ''' The key is a column key of the parallel load grid. Keys not listed here, and the listed keys
    ''' with empty text, raise ShowMessage with an empty string.
    ''' </summary>
    Private Sub showParallelLoadMsgs(key As String)
        Dim msg As String = ""
        If key = "Parallel_dead" Then
            msg = ""

        ElseIf key = "Parallel_live" Then
            msg = ""

        ElseIf key = "Parallel_b0" Then
            msg = ""

        ElseIf key = "Parallel_tf" Then
            msg = ""


        ElseIf key = "Parallel_loadStart" Then
            msg = "<b><font size='4'>Start distance of parallel load:</font></b><br/>• Distance measured from left hand support"


        ElseIf key = "Parallel_loadEnd" Then
            msg = "<b><font size='4'>End distance of parallel load:</font></b><br/>• Distance measured from left hand support"

        End If

        RaiseEvent ShowMessage(msg)
    End Sub

    ''' <summary>
    ''' Handles AfterCellActivate so that moving between cells with the keyboard shows the same
    ''' column help as hovering. No message is raised when there is no active cell.
    ''' </summary>
    Private Sub parallelLoadingGrid_EnterElement(sender As Object, e As EventArgs) Handles parallelLoadingGrid.AfterCellActivate
        Dim cell As UltraGridCell = parallelLoadingGrid.ActiveCell
        If Not (cell Is Nothing) Then
            showParallelLoadMsgs(cell.Column.Key)
        End If
    End Sub

   
End Class
