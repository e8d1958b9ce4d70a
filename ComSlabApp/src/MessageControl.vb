' Shows MessageManager.ErrorList in an Infragistics grid. updateGrid binds the list, wraps
' Description text, then OrderGrid numbers and colours rows and sets a show flag for each type
' present. FilterByType hides rows of types whose flag is off and renumbers the visible ones.
' ResetGrid binds an empty list, and hovering over the grid rebinds it.
Imports ComSlabController

Public Class MessageControl
    Private errorCounter As Integer = 0
    Private warningCounter As Integer = 0
    Private MessageCounter As Integer = 0
    Private showError As Boolean = False
    Private showWarning As Boolean = False
    Private showMessage As Boolean = False

    ''' <summary>
    ''' Rows whose Type matches no case keep their Hidden state. With only showError set, rows
    ''' Error, Warning, Error get No 1, hidden, 2.
    ''' </summary>
    Private Sub FilterByType()
        Dim count As Integer = Me.m_Grid.Rows.Count
        Dim row As Infragistics.Win.UltraWinGrid.UltraGridRow
        Dim idx As Integer = 1
        For i As Integer = 0 To count - 1
            row = Me.m_Grid.Rows(i)
            Select Case (row.Cells("Type").Value).ToString()
                Case ComSlabController.ErrorMessage.ErrorType.Error.ToString
                    row.Hidden = Not showError
                Case ComSlabController.ErrorMessage.ErrorType.Warning.ToString
                    row.Hidden = Not showWarning
                Case ComSlabController.ErrorMessage.ErrorType.Message.ToString
                    row.Hidden = Not showMessage
            End Select
            If Not row.Hidden Then
                row.Cells("No").Value = idx
                idx += 1
            End If
        Next
    End Sub

    Private Sub MessageControl_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Public Sub updateGrid()
        Me.m_Grid.DataSource = MessageManager.ErrorList
        Me.m_Grid.DisplayLayout.Bands(0).Columns("Description").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.WrapText
        Me.m_Grid.DataBind()
        OrderGrid()
    End Sub

    Public Sub ResetGrid()
        ' An empty list clears the rows but keeps the bound columns, so the Description style can
        ' still be set.
        Dim newList As New List(Of ErrorMessage)
        Me.m_Grid.DataSource = newList
        Me.m_Grid.DisplayLayout.Bands(0).Columns("Description").Style = Infragistics.Win.UltraWinGrid.ColumnStyle.WrapText
        Me.m_Grid.DataBind()
    End Sub

    ''' <summary>
    ''' Numbers every row 1..n whatever its visibility, colours Error red and Warning black. Flags
    ''' are only ever set True, never cleared.
    ''' </summary>
    Private Sub OrderGrid()
        For i As Integer = 0 To Me.m_Grid.Rows.Count - 1
            Me.m_Grid.Rows(i).Cells("No").Value = i + 1
            Dim Type As String = (Me.m_Grid.Rows(i).Cells("Type").Value).ToString
            If Type = ComSlabController.ErrorMessage.ErrorType.Error.ToString Then
                Me.m_Grid.Rows(i).Appearance.ForeColor = Color.Red
                showError = True
            ElseIf Type = ComSlabController.ErrorMessage.ErrorType.Warning.ToString Then
                Me.m_Grid.Rows(i).Appearance.ForeColor = Color.Black
                showWarning = True
            ElseIf Type = ComSlabController.ErrorMessage.ErrorType.Message.ToString Then
                showMessage = True
            End If
        Next
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub ShowLayout()

    End Sub
    Public Sub hideLayout()

    End Sub

    ''' <summary>
    ''' Despite its name, this handles MouseHover, so each hover rebinds and renumbers the grid.
    ''' </summary>
    Private Sub m_Grid_BindingContextChanged(sender As Object, e As EventArgs) Handles m_Grid.MouseHover
        updateGrid()
    End Sub

End Class
