' Declares part of a designer-generated user control for structure input: labels, a check box and
' a text editor for the short modular ratio, a field holding the structure data, and the events
' the control raises to whatever hosts it.
Imports C1.C1Preview
Imports System.ComponentModel
Imports C1.C1Preview.Export
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar

''' <summary>
''' Methods used to display and capture structure info
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class StructureControl
	Inherits System.Windows.Forms.UserControl

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents concreteSpanTypeLbl As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
	''' <summary>
	''' Declared WithEvents so that Handles clauses in this class can respond to this control's
	''' events.
	''' </summary>
	Friend WithEvents autoModularRatioChk As CheckBox
	Friend WithEvents lblConcreteShortModularRatio As Infragistics.Win.Misc.UltraLabel
	Friend WithEvents txtConcreteShortModularRatio As Infragistics.Win.UltraWinEditors.UltraTextEditor

#Region "Fields, Events and Delegates"

    ''' <summary>
    ''' Holds the structure being worked on; it is Nothing until assigned.
    ''' </summary>
    Private structureData As ComSlabController.LorvaraStructure

    ''' <summary>
    ''' If no handler is attached, RaiseEvent on any of these events does nothing.
    ''' </summary>
    Public Event showMessage As showMessageEventHandler
    Public Event ClearResult As ClearResultEventHandler
    ''' <summary>
    ''' Unlike the other events, this one uses the standard EventHandler signature of a sender and
    ''' an EventArgs.
    ''' </summary>
    Public Event ReinforcementTypeChanged As EventHandler
    Public Event RepaintCrossSection As RepaintCrossSectionEventHandler
    Public Event RepaintGeneralArrangementGraph As RepaintGeneralArrangementGraphEventHandler
    Public Event ResetFireDesignMethod As ResetFireDesignMethodEventHandler

#End Region

End Class
