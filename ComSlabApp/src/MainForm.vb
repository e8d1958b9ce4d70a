' Designer-generated half of the application's main window. It declares the Infragistics toolbar,
' tab, explorer-bar and status-bar controls and the application's own controls as WithEvents
' fields, so that event handlers elsewhere in the partial class can bind to them through Handles
' clauses. Dispose releases the designer's components container only on explicit disposal and then
' always defers to the base form. The class also exposes a ShowMessage event and holds two private
' strings for a country and its ISO 3166 two-letter code.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True. A finalizer call passes False, and
        ' then managed objects must not be touched. The Nothing check covers a form whose
        ' container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This runs on both branches, so the base form always frees its handle and child controls
        ' after the container has been handled.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents makes each control reachable from the rest of the assembly and lets
    ''' methods subscribe to its events with Handles clauses instead of AddHandler.
    ''' </summary>
    Friend WithEvents m_StatusBar As Infragistics.Win.UltraWinStatusBar.UltraStatusBar
    Friend WithEvents m_TabControl As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabControl1 As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage2 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabSharedControlsPage4 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents mainGroupBox As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' There is one dock area per form edge: top, bottom, left and right. Each is paired with
    ''' m_ToolbarsManager, which places its toolbars into these areas.
    ''' </summary>
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Top As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents m_ToolbarsManager As Infragistics.Win.UltraWinToolbars.UltraToolbarsManager
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Bottom As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Left As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents _MainForm_Toolbars_Dock_Area_Right As Infragistics.Win.UltraWinToolbars.UltraToolbarsDockArea
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents m_serviceabilitylbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents maxUnitLAbel As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents m_normalStageLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents m_fireTxt As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents m_LeftExplorerBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    ''' <summary>
    ''' The numbered container controls each host one control inside a group of m_LeftExplorerBar.
    ''' Their numbering does not say which group holds which control.
    ''' </summary>
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents m_MessageControl As ComSlabApp.MessageControl
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents m_infoControl As ComSlabApp.InfoControl
    Friend WithEvents m_CrossSectionGraph As ComSlabApp.CrossSectionGraph
    Friend WithEvents m_GeneralArrangementGraph As ComSlabApp.GeneralArrangementGraph
    Friend WithEvents UltraExplorerBarContainerControl5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents m_LoadingGraph As ComSlabApp.LoadingGraph
    Friend WithEvents UltraExplorerBarContainerControl6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents m_ResultsGraphs As ComSlabApp.ResultsGraphs
    ''' <summary>
    ''' This main tab control is followed by its pages, declared as pairs of a tab page and one
    ''' application control: structures, loading, design and results.
    ''' </summary>
    Friend WithEvents m_MainUltraTab As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage3 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents m_StructuresTab As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents m_StructureControl As ComSlabApp.StructureControl
    Friend WithEvents m_LoadingTab As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents m_LoadingControl As ComSlabApp.LoadingControl
    Friend WithEvents m_DesignTab As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents m_DesignControl As ComSlabApp.DesignControl
    Friend WithEvents m_ResultsTab As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents m_ResultsControl As ComSlabApp.ResultsControl
    Friend WithEvents UltraToolTipManager1 As Infragistics.Win.UltraWinToolTip.UltraToolTipManager
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox

    ''' <summary>
    ''' Member Variables
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ShowMessage As ShowMessageEventHandler
    ''' <summary>
    ''' Both strings start as Nothing because no initializer is given, so any code that reads them
    ''' before they are assigned must allow for that.
    ''' </summary>
    Private country As String
    Private iso3166TwoLetterCode As String

End Class
