' Routes the loading control's grid and text-box events into the shared loading object and into
' three raised events. Hovering over, or activating, a cell or header in the point or
' perpendicular grid looks up help markup by column key and raises ShowMessage. Editing a cell in
' any of the three grids stores that row's bound object in the matching Current property of
' loading, then raises Clearresult and RepaintLoad in that order. Leaving a required text box with
' no usable value prompts the user and puts focus back on that box.
Imports Infragistics.Win.UltraWinGrid
Imports ComSlabController

Partial Public Class LoadingControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signatures for the events this control raises: two with no arguments after a grid edit, and
    ''' one carrying a help string with HTML-style markup.
    ''' </summary>
    Public Delegate Sub ClearresultEventHandler()
    Public Delegate Sub RepaintLoadEventHandler()
    Public Delegate Sub ShowMessageEventHandler(ByVal msg As String)

    ''' <summary>
    ''' GetContext returns the cell or column header the hovered element belongs to, or Nothing, so
    ''' hovering a data cell or its header gives the same column key.
    ''' </summary>
    Private Sub perpendicularLoadsGrid_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles perpendicularLoadsGrid.MouseEnterElement

        Dim msg As String = ""

        Dim uiElement As Infragistics.Win.UIElement

        uiElement = e.Element

        Dim cell As UltraGridCell = uiElement.GetContext(GetType(UltraGridCell))

        If cell IsNot Nothing Then

            showPerpLoadMsgs(cell.Column.Key)

        Else

            ' Headers are checked only when no cell was found, so hovering other parts of the grid
            ' raises no message.
            Dim headerObj As ColumnHeader = uiElement.GetContext(GetType(ColumnHeader))

            If headerObj IsNot Nothing Then

                showPerpLoadMsgs(headerObj.Column.Key)

            Else

            End If

        End If


    End Sub

    ''' <summary>
    ''' ShowMessage is raised for every key, including unmatched ones, in which case msg keeps its
    ''' initial value.
    ''' </summary>
    Private Sub showPerpLoadMsgs(ByVal key As String)

        Dim msg As String = ""

        If key = "Perpendicular_dead" Then

            msg = ""

        ElseIf key = "Perpendicular_live" Then

            msg = ""

        ElseIf key = "Perpendicular_b0" Then

            msg = ""

        ElseIf key = "Perpendicular_x" Then

            ' The markup is a large bold title, a line break, then a bullet line, and whatever
            ' handles ShowMessage has to render it.
            msg = "<b><font size='4'>Location of perpendicular load:</font></b><br/>" & _
                  "• Distance measured to the centre of the load from left hand support"

        ElseIf key = "Perpendicular_tf" Then

            msg = ""

        End If

        RaiseEvent ShowMessage(msg)

    End Sub

    ''' <summary>
    ''' Shows the same help on click or keyboard activation as on hover.
    ''' perpendicularLoadsGrid_AfterCellActivate also handles this event, so activation updates
    ''' loading.CurrentPerpendicular too.
    ''' </summary>
    Private Sub perpendicularLoadsGrid_EnterElement(sender As Object, e As System.EventArgs) Handles perpendicularLoadsGrid.AfterCellActivate

        Dim cell As UltraGridCell = perpendicularLoadsGrid.ActiveCell

        If cell IsNot Nothing Then

            showPerpLoadMsgs(cell.Column.Key)

        Else

        End If

    End Sub

    Private Sub PointLoadGrid_MouseEnterElement(sender As Object, e As Infragistics.Win.UIElementEventArgs) Handles PointLoadGrid.MouseEnterElement

        Dim msg As String = ""

        Dim uiElement As Infragistics.Win.UIElement

        uiElement = e.Element

        Dim cell As UltraGridCell = uiElement.GetContext(GetType(UltraGridCell))

        If cell IsNot Nothing Then

            showPointLoadMsgs(cell.Column.Key)

        Else

            Dim headerObj As ColumnHeader = uiElement.GetContext(GetType(ColumnHeader))

            If headerObj IsNot Nothing Then

                showPointLoadMsgs(headerObj.Column.Key)

            Else

            End If

        End If

    End Sub

    ''' <summary>
    ''' Works like showPerpLoadMsgs, but for the PointLoadGrid column keys, which all begin with
    ''' "Point_".
    ''' </summary>
    Private Sub showPointLoadMsgs(ByVal key As String)

        Dim msg As String = ""

        If key = "Point_dead" Then

            msg = ""

        ElseIf key = "Point_live" Then

            msg = ""

        ElseIf key = "Point_b0" Then

            msg = "<b><font size='4'>Width of point load:</font></b><br/>" & _
                  "• Width of point load perpendicular to span"

        ElseIf key = "Point_tf" Then

            msg = "<b><font size='4'>Thickness of finishes (excluding screed), tf*:</font></b><br/>" & _
                  "• Finishes are assumed to be combustible for fire engineering calculations"

        ElseIf key = "Point_location" Then

            msg = "<b><font size='4'>Location of point load:</font></b><br/>" & _
                  "• Distance measured to the centre of the load from left hand support"

        ElseIf key = "Point_length" Then

            msg = "<b><font size='4'>Length of point load:</font></b><br/>" & _
                  "• Length of point load in the direction of the span"
        End If

        RaiseEvent ShowMessage(msg)

    End Sub

    Private Sub PointLoadGrid_EnterElement(sender As Object, e As System.EventArgs) Handles PointLoadGrid.AfterCellActivate


        Dim msg As String = ""

        Dim cell As UltraGridCell = PointLoadGrid.ActiveCell

        If cell IsNot Nothing Then

            showPointLoadMsgs(cell.Column.Key)

        End If

    End Sub

    ''' <summary>
    ''' One handler serves all three grids. The sender decides which Current property gets the
    ''' edited row's ListObject, and DirectCast requires that object to be of the type bound to that
    ''' grid.
    ''' </summary>
    Private Sub parallelLoadingGrid_AfterCellUpdate(sender As Object, e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles parallelLoadingGrid.AfterCellUpdate, PointLoadGrid.AfterCellUpdate, perpendicularLoadsGrid.AfterCellUpdate

        If sender Is parallelLoadingGrid Then

            loading.CurrentParallel = DirectCast(e.Cell.Row.ListObject, ParallelLoad)

        ElseIf sender Is perpendicularLoadsGrid Then

            loading.CurrentPerpendicular = DirectCast(e.Cell.Row.ListObject, PerpendicularLoad)

        ElseIf sender Is PointLoadGrid Then

            loading.CurrentPoint = DirectCast(e.Cell.Row.ListObject, PointLoading)

        End If

        ' Clearresult is raised before RepaintLoad, so listeners see results cleared before the
        ' load redraw is requested.
        RaiseEvent Clearresult()
        RaiseEvent RepaintLoad()


    End Sub

    ''' <summary>
    ''' Keeps loading.CurrentParallel on the row the user is on, even before any edit is made.
    ''' </summary>
    Private Sub parallelLoadingGrid_AfterCellActivate(sender As Object, e As System.EventArgs) Handles parallelLoadingGrid.AfterCellActivate

        loading.CurrentParallel = DirectCast(parallelLoadingGrid.ActiveCell.Row.ListObject, ParallelLoad)

    End Sub

    Private Sub parallelLoadingGrid_AfterCellUpdate(sender As Object, e As System.EventArgs)

        ValidationManager.validateParallelLoadTable()

    End Sub

    Private Sub perpendicularLoadsGrid_AfterCellActivate(sender As Object, e As System.EventArgs) Handles perpendicularLoadsGrid.AfterCellActivate

        loading.CurrentPerpendicular = DirectCast(perpendicularLoadsGrid.ActiveCell.Row.ListObject, PerpendicularLoad)

    End Sub

    Private Sub PointLoadGrid_AfterCellActivate(sender As Object, e As System.EventArgs) Handles PointLoadGrid.AfterCellActivate

        loading.CurrentPoint = DirectCast(PointLoadGrid.ActiveCell.Row.ListObject, PointLoading)

    End Sub

    ''' <summary>
    ''' Nine text boxes share this Leave handler, and each sender is cast to UltraTextEditor.
    ''' </summary>
    Private Sub TxtBox_Leave(sender As Object, e As System.EventArgs) Handles screedDensityTxt.Leave, screedDepthTxt.Leave, imposedTxt.Leave, partitionTxt.Leave, ceilingServiceTxt.Leave, finishesTxt.Leave, NumberOfParallelLoadsTxt.Leave, numberOfPerpendicularLoadingTxt.Leave, numberOfpointLoadTxt.Leave

        Try


            Dim txtBox As Infragistics.Win.UltraWinEditors.UltraTextEditor = CType(sender, Infragistics.Win.UltraWinEditors.UltraTextEditor)


            ' A lone "." counts as no value, and any other text passes this check.
            If txtBox.Text = "." Or txtBox.Text = "" Then

                MsgBox("Please enter a value for this field")
                ' Focus is posted with BeginInvoke so it runs after the current focus change
                ' completes, rather than being overridden by it.
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() txtBox.Focus()))

            Else

                Exit Sub

            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
