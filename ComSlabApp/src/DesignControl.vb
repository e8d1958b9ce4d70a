' Designer-maintained half of DesignControl, a UserControl that lays out Infragistics text
' editors, labels, link labels, a combo box and panels for entering load, fire, frequency and
' category values. Every control is a Friend WithEvents field, so handlers in the class can bind
' with Handles clauses. The class also keeps a LorvaraDesign reference and exposes ShowMessage and
' ClearResult events for a host to subscribe to. Dispose releases the designer's component
' container before handing off to the base control.
Imports ComSlabController
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DesignControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new control to any WithEvents field moves its Handles-bound handlers to that
    ''' control, so replacing these fields at run time keeps event wiring intact.
    ''' </summary>
    Friend WithEvents partialFireTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents superImposedDeadLoadsLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents partialFireLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents partialDeadLoadTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents partialImposedLoadTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents partialSuperLoadTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents partialFrequencyTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents viberationLimitLbl As Infragistics.Win.Misc.UltraLabel
    ''' <summary>
    ''' Combo box for the imposed load category, paired with imposedLoadCategoryLbl as its caption.
    ''' </summary>
    Friend WithEvents imposedCategoryCb As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents psiL1Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents psiL2Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents psiL3Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents imposedLoadCategoryLbl As Infragistics.Win.Misc.UltraLabel
    ''' <summary>
    ''' Formatted link labels rather than plain labels, so their captions can hold formatted text.
    ''' </summary>
    Friend WithEvents psiL1lbl As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents psiL2lbl As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents psiL3lbl As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraLabel6 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPanel2 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraPanel3 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraLabel14 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel13 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel12 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel11 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel10 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel9 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel7 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraPanel4 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraPanel5 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraPanel6 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraLabel15 As Infragistics.Win.Misc.UltraLabel

    ''' <summary>
    ''' Private, so only code of this class can read or replace the design instance.
    ''' </summary>
    Private design As LorvaraDesign

    ''' <summary>
    ''' overide for a showMessageEvent
    ''' </summary>
    Public Event ShowMessage As ShowMessageEventHandler

    ''' <summary>
    ''' Override for clearResultEvent
    ''' </summary>
    Public Event ClearResult As ClearResultEventHandler

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer added no container-owned components, hence
        ' the check; when disposing is False, managed components are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not components existed, so the base control always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
