Partial Class DesignControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents m_MainBar As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBarContainerControl6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents designMethodLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents fireResistanceperiodLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents proportionOfLiveLoadsLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents fireDesignMethodCb As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents fireResistanceCb As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents proportionLiveLoadTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents shearDesignmethodLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents shearDesignMethodCb As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents constructionStage2Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents constructionStage1Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents imposedLoadsLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents totalLoadsLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents imposedLoad1Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents imposedLoad2Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents totalLoad1Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents totalLoad2Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents constructionStageNp1Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents constructionStageNp2Txt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents constructionStageLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents deadLoadsLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents partialImposedloadsLbl As Infragistics.Win.Misc.UltraLabel
End Class
