' Constructor for the main window: it builds the designer layout, sets the icon and a title ending
' in " v" plus the version, applies styles and customized toolbars, and opens a new project. It
' then routes the clear-result events of the structure, design and loading controls to
' ClearResult, hooks the toolbar events, and shows messages in the info control. The process ends
' if the current culture is not English, and otherwise debug logging is set from the registry.
Imports GLib
Imports ComSlabController
Imports System.Threading
Imports System.Data.OleDb
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinToolbars
Imports System.Globalization

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private WithEvents m_constructionStageTxt As Infragistics.Win.Misc.UltraLabel
    Private WithEvents m_ServiceabilityStageTxt As Infragistics.Win.Misc.UltraLabel
    Private WithEvents m_FireStagetxt As Infragistics.Win.Misc.UltraLabel
    Private WithEvents m_maxUnityFactorTxt As Infragistics.Win.Misc.UltraLabel
    Private WithEvents m_normalStageTxt As Infragistics.Win.Misc.UltraLabel

    Dim isLocked As Boolean = True

    Dim showUnRegMessage As Boolean = False
    Dim afterCheckDesignCode As Boolean = False
    Private notShowMessageWhenLoad As Boolean = False

#Region "Properties"

    Dim userHostIpAddress As String = ""
#End Region

    Public Sub New()
        InitializeComponent()
        Icon = ComSlabRes.MelneNiaResourcesManager.SoftwareIcon
        Dim version As String = ComSlabRes.MelneNiaResourcesManager.Version2
        Me.Text = ComSlabRes.MelneNiaResourcesManager.MainInterfaceTitle & " v" & version
        ApplyStyles(Me)
        LoadCustomizedToolBars()
        newProject()
        notShowMessageWhenLoad = True
        AddHandler m_StructureControl.ReinforcementTypeChanged, AddressOf m_DesignControl.UpdateFireDesignAfterReinforcementTypeChanged
        AddHandler m_StructureControl.ResetFireDesignMethod, AddressOf ResetFireDesignMethodForShallowProfile
        AddHandler m_DesignControl.ClearResult, AddressOf ClearResult
        AddHandler m_LoadingControl.Clearresult, AddressOf ClearResult
        AddHandler m_StructureControl.ClearResult, AddressOf ClearResult
        ' Removing the handler before adding it leaves exactly one subscription, so a click is
        ' never handled twice, even if the handler was already attached.
        RemoveHandler m_ToolbarsManager.ToolClick, AddressOf toolbarsManager_ToolClick
        AddHandler m_ToolbarsManager.ToolClick, AddressOf toolbarsManager_ToolClick
        AddHandler m_ToolbarsManager.AfterToolActivate, AddressOf toolbarsManager_AfterToolActivate
        AddHandler m_ToolbarsManager.AfterToolDeactivate, AddressOf toolbarsManager_AfterToolDeactivate
        AddHandler ShowMessage, AddressOf m_infoControl.InitMessageLabel
        ' Clearing cached data makes the check below read the current regional settings rather
        ' than values cached earlier.
        Thread.CurrentThread.CurrentCulture.ClearCachedData()
        Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' An EnglishName such as "English (United Kingdom)" passes, while "French (France)" fails.
        If Not culture.EnglishName.StartsWith("English") Then
            MessageBox.Show(Me, "Unable to proceed - MelneNia requires the Regional Settings on your system set to 'English'", "Software Regional Settings", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ' This runs only after all the setup above, so the form is fully constructed before
            ' the process exits with code 3.
            Environment.Exit(3)
        End If
        ComSlabController.LogManager.isDebug = RegistryManager.CheckISDebug()
    End Sub
End Class
