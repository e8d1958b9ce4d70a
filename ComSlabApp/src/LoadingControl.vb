' Designer-side part of a WinForms user control for load input: it declares Infragistics text
' editors, labels and panels, plus two grids (point loads and perpendicular loads), a
' LorvaraLoading field, three public events and three colour lists. Only disposal is implemented
' here.
Imports ComSlabController
Imports Infragistics.Win.UltraWinGrid
Imports ComSlabController.GlobalConst
Imports Infragistics.Win
Imports ComSlabRes
Imports Infragistics.Win.UltraWinEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class LoadingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose, not during finalization, and
        ' only if the container was ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the control and its child controls are still
        ' released when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents NumberOfParallelLoadsTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents numberOfPerpendicularLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents numberOfPerpendicularLoadingTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents numberOfPointLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents numberOfpointLoadTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents PointLoadGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraPanel2 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel7 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel6 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPanel3 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents perpendicularLoadsGrid As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraPanel4 As Infragistics.Win.Misc.UltraPanel

    Private loading As LorvaraLoading

    ''' <summary>
    ''' RaiseEvent on any of these three events does nothing when no handler is attached, so raising
    ''' them needs no null check.
    ''' </summary>
    Public Event ShowMessage As ShowMessageEventHandler
    Public Event Clearresult As ClearresultEventHandler
    Public Event RepaintLoad As RepaintLoadEventHandler

    ''' <summary>
    ''' different ParallelLoadsCount number has different color
    ''' </summary>
    ''' <remarks></remarks>
    Private parallel_ColorList As List(Of Color)
    ''' <summary>
    ''' Both lists are List(Of Color) and stay Nothing until assigned.
    ''' </summary>
    Private perp_ColorList, point_ColorList As List(Of Color)

End Class
