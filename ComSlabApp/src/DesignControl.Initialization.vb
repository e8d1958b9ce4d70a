' Fills the design panel's controls from the current project's design settings. The constructor
' does this only when a project is loaded, and LoadData refreshes the panel with handlers
' detached.
Imports ComSlabController
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid

Partial Public Class DesignControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If ComSlabController.ProjectManager.Project IsNot Nothing Then
            ' InitUI reads Project.Design, so it is skipped when no project exists.
            InitUI()
        End If


    End Sub
    Sub LoadData()
        ' Handlers are removed before the refresh and added back only after it.
        RemoveHandlers()
        InitUI()
        AddHandlers()
    End Sub

    Public Sub ResetFireDesignMethodForShallowProfile()
        fireDesignMethodCb.Value = 0
    End Sub

    Private Sub InitUI()
        design = ComSlabController.ProjectManager.Project.Design
        InitDefliction()
        InitFireDesign()
        InitPartialLoad()
        InitPSI()
    End Sub

End Class
