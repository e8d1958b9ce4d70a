' Styles the main form and its child controls with colours from MelneNiaResourcesManager, and
' looks up a country from registration data. ApplyStyles walks the control tree depth-first from
' the control it is given, matching each child by exact runtime type, setting its colours and
' appearances, then recursing into it. Text editors also get handlers that switch their border
' between black and orange while they are being edited. DetectCountry reads the registration
' details and, when one returned field parses as an IP address, stores the country and ISO 3166
' two-letter code found for that address. UpdateSlabAlpha copies the project's slab alpha into the
' structure control's modular ratio box.
Imports C1.Win.C1PrintPreview
Imports System.Drawing.Design
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics.Win.UltraWinExplorerBar
Imports Sci.Plotters
Imports GLib
Imports System.Math
Imports Infragistics.Shared
Imports netDxf
Imports ComSlabController
Imports System.Net
Imports WorldDomination.Net
Imports ComSlabApp.SharedApp
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region " Member Field Definition and Construction "


#End Region

#Region "Methods"



	''' <summary>
	''' Sets the form's country and two-letter code from the registration data; if any step throws,
	''' the exception is swallowed and both values keep whatever they held before.
	''' </summary>
	Private Sub DetectCountry()
		Try
			Dim cf As String = ""
			Dim customer As String = ""
			Dim pcode As String = ""
			' Email and product name are seeded before the call below, while the other locals
			' start empty; after the call only l2 is read.
			Dim email As String = ComSlabController.ProjectManager._rpu.GetRegistrationEmail()
			Dim productName As String = ComSlabController.ProjectManager._rpu.GetSoftwareName()
			Dim l9 As String = ""
			Dim l10 As String = ""
			Dim Num_Licences As String = ""
			Dim exp_day As String = ""
			Dim exp_month As String = ""
			Dim exp_year As String = ""
			Dim email_ip As String = ""
			Dim l2 As String = ""
			Dim regCountry As String = ""
			Dim pcode_ver As String = ""
			Dim version As String = ""
			Dim Is_Upg_Code As String = ""
			Dim dongle As String = ""
			Dim Lcount As String = ""
			'check door the registration values
			ComSlabController.ProjectManager._rpu.GetRegistrationDetails(cf, customer, pcode, email, productName, l9, l10, Num_Licences, exp_day, exp_month, exp_year, email_ip, l2, regCountry, pcode_ver, version, Is_Upg_Code, dongle, Lcount)
			' TryParse accepts IPv4 or IPv6 text and leaves ip as Nothing on failure, so an empty
			' or non-address l2 simply skips the lookup.
			Dim ip As IPAddress = Nothing

			If IPAddress.TryParse(l2, ip) Then
				' Country and Iso3166TwoLetterCode are extension methods on IPAddress brought in
				' by the WorldDomination.Net import, resolving the location from the address
				' itself.
				country = ip.Country()
				iso3166TwoLetterCode = ip.Iso3166TwoLetterCode()
			End If

		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Its signature matches FormClosed, so attaching it to another form's FormClosed event closes
	''' this form whenever that one closes.
	''' </summary>
	Private Sub closeFrom(ByVal sender As Object, ByVal e As FormClosedEventArgs)
		Me.Close()
	End Sub



	''' <summary>
	''' The form background is set only when o is the MainForm itself, while the rest is applied to
	''' children, so calling it with the form styles the whole window in one pass.
	''' </summary>
	Private Sub ApplyStyles(ByVal o As Control)

		If o.GetType() Is GetType(MainForm) Then
			CType(o, MainForm).BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
		End If

		' The checks below compare exact types with Is, so a subclass of, say, UltraPanel is not
		' styled, although it is still recursed into at the end of the loop.
		For Each c As Object In o.Controls

			'
			' Splitter containers
			'
			If c.GetType() Is GetType(SplitContainer) Then
				CType(c, SplitContainer).BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, SplitContainer).Panel1.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, SplitContainer).Panel2.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
			End If

			'
			' Tab Control
			'
			If c.GetType() Is GetType(UltraTabControl) Then
				' The numeric style value is cast straight to the enum, so it depends on that
				' enum's numbering rather than on a named member.
				CType(c, UltraTabControl).Style = CType(7, UltraTabControlStyle)
				CType(c, UltraTabControl).ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Default
				CType(c, UltraTabControl).BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground

				' Two appearance objects are built per tab control and shared by all of its tabs,
				' so changing one later changes every tab of that control at once.
				Dim activeTabAppearance As New Infragistics.Win.Appearance()
				activeTabAppearance.BackGradientStyle = GradientStyle.None
				activeTabAppearance.BackColor = ComSlabRes.MelneNiaResourcesManager.TabActiveBackground
				activeTabAppearance.ForeColor = ComSlabRes.MelneNiaResourcesManager.TabActiveForeColor
				activeTabAppearance.FontData.BoldAsString = "True"

				Dim tabAppearance As New Infragistics.Win.Appearance()
				tabAppearance.BackColor = ComSlabRes.MelneNiaResourcesManager.TabBackground
				tabAppearance.BackGradientStyle = GradientStyle.None
				tabAppearance.ForeColor = ComSlabRes.MelneNiaResourcesManager.TabForeColor
				tabAppearance.FontData.BoldAsString = "False"

				For Each tab As UltraTab In CType(c, UltraTabControl).Tabs
					' Every tab gets a fixed width of 90, whatever its caption length.
					tab.FixedWidth = 90
					tab.Appearance = tabAppearance
					tab.ActiveAppearance = activeTabAppearance
				Next
			End If

			'
			' Groups
			'
			If c.GetType() Is GetType(UltraGroupBox) Then
				If CType(c, UltraGroupBox).Appearance.BackColor = Color.Transparent Then
					' Continue For also skips the recursive call at the bottom of the loop, so the
					' children of a transparent group box are left unstyled.
					Continue For
				End If

				CType(c, UltraGroupBox).Appearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
			End If

			'
			' Menu
			'
			If c.GetType() Is GetType(UltraToolbarsDockArea) Then
				' Each dock area points to its toolbars manager, so a form with several dock areas
				' applies these same settings to one manager several times, with the same result.
				CType(c, UltraToolbarsDockArea).ToolbarsManager.Style = ToolbarStyle.Default
				CType(c, UltraToolbarsDockArea).ToolbarsManager.Appearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraToolbarsDockArea).ToolbarsManager.Appearance.BackColor2 = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraToolbarsDockArea).ToolbarsManager.ToolbarSettings.Appearance.ForeColor = ComSlabRes.MelneNiaResourcesManager.MenuForeColor
				CType(c, UltraToolbarsDockArea).ToolbarsManager.ToolbarSettings.HotTrackAppearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				' Hot-tracked items fade horizontally from the main background to white, and the
				' border is drawn in the background colour so it does not show.
				CType(c, UltraToolbarsDockArea).ToolbarsManager.ToolbarSettings.HotTrackAppearance.BackColor2 = Color.White
				CType(c, UltraToolbarsDockArea).ToolbarsManager.ToolbarSettings.HotTrackAppearance.BackGradientStyle = GradientStyle.Horizontal
				CType(c, UltraToolbarsDockArea).ToolbarsManager.ToolbarSettings.HotTrackAppearance.BorderColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.Appearance.ForeColor = Color.Black
				' This colour is fixed here rather than taken from MelneNiaResourcesManager, so it
				' does not follow the scheme.
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.Appearance.BackColor = Color.FromArgb(246, 246, 246)
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.HotTrackAppearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.HotTrackAppearance.BackColor2 = Color.White
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.HotTrackAppearance.BackGradientStyle = GradientStyle.Horizontal
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.HotTrackAppearance.ForeColor = ComSlabRes.MelneNiaResourcesManager.MenuForeColor
				CType(c, UltraToolbarsDockArea).ToolbarsManager.MenuSettings.HotTrackAppearance.BorderColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
			End If

			'
			' Panels
			'
			If c.GetType() Is GetType(UltraPanel) Then
				' As with group boxes, a transparent panel is skipped together with everything
				' inside it.
				If CType(c, UltraPanel).Appearance.BackColor = Color.Transparent Then
					Continue For
				End If

				CType(c, UltraPanel).Appearance.BackColor = ComSlabRes.MelneNiaResourcesManager.PanelBackground
				CType(c, UltraPanel).Appearance.BackColor2 = Color.White
			End If

			'
			' Text Editors
			'
			If c.GetType() Is GetType(UltraTextEditor) Then
				CType(c, UltraTextEditor).BackColor = Color.White
				CType(c, UltraTextEditor).Appearance.BorderColor = Color.Black
				' Handlers are added on every pass, so calling ApplyStyles again on the same
				' controls attaches a further pair to each editor.
				AddHandler CType(c, UltraTextEditor).AfterEnterEditMode, New EventHandler(AddressOf UltraTextEditor_GotFocus)
				AddHandler CType(c, UltraTextEditor).AfterExitEditMode, New EventHandler(AddressOf UltraTextEditor_LostFocus)
			End If

			'
			' Combos
			'
			If c.GetType() Is GetType(UltraComboEditor) Then
				CType(c, UltraComboEditor).DisplayStyle = EmbeddableElementDisplayStyle.Default
				' The button style is given by number, cast to UIElementButtonStyle, as with the
				' tab style above.
				CType(c, UltraComboEditor).ButtonStyle = CType(9, UIElementButtonStyle)
				CType(c, UltraComboEditor).BorderStyle = UIElementBorderStyle.Solid
				CType(c, UltraComboEditor).UseOsThemes = Infragistics.Win.DefaultableBoolean.False
				CType(c, UltraComboEditor).Appearance.BorderColor = Color.Black
				CType(c, UltraComboEditor).ButtonAppearance.BackColor = Color.Transparent
			End If

			'
			' Explorer Bar
			'
			If c.GetType() Is GetType(UltraExplorerBar) Then
				' Expando Buttons
				Dim appearance21 As New Infragistics.Win.Appearance()
				appearance21.BackColor = ComSlabRes.MelneNiaResourcesManager.ExplorerBarBackground
				appearance21.ForeColor = ComSlabRes.MelneNiaResourcesManager.ExplorerBarForeColor
				appearance21.FontData.BoldAsString = "True"
				appearance21.BackGradientStyle = GradientStyle.None
				' One appearance object is shared by all four group header states, so active,
				' hot-tracked and normal headers look the same.
				CType(c, UltraExplorerBar).GroupSettings.AppearancesLarge.ActiveAppearance = appearance21
				CType(c, UltraExplorerBar).GroupSettings.AppearancesLarge.HeaderAppearance = appearance21
				CType(c, UltraExplorerBar).GroupSettings.AppearancesLarge.HeaderHotTrackAppearance = appearance21
				CType(c, UltraExplorerBar).GroupSettings.AppearancesLarge.ActiveHeaderAppearance = appearance21

				' Background
				CType(c, UltraExplorerBar).Appearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraExplorerBar).Appearance.BackColor2 = Color.White
				' The CByte casts keep each component within 0 to 255; the border colour is set
				' here even though the style on the next line turns the border off.
				CType(c, UltraExplorerBar).Appearance.BorderColor = Color.FromArgb(CInt(CByte(134)), CInt(CByte(166)), CInt(CByte(208)))
				CType(c, UltraExplorerBar).BorderStyle = UIElementBorderStyle.None
			End If

			'
			' Status Bar
			'
			If c.GetType() Is GetType(UltraStatusBar) Then
				' The status bar uses the same horizontal fade as the toolbar hot-track, from the
				' main background to white.
				CType(c, UltraStatusBar).Appearance.BackColor = ComSlabRes.MelneNiaResourcesManager.MainBackground
				CType(c, UltraStatusBar).Appearance.BackColor2 = Color.White
				CType(c, UltraStatusBar).Appearance.BackGradientStyle = GradientStyle.Horizontal
			End If

			'
			' Recursive call for menus
			'
			ApplyStyles(CType(c, Control))
		Next
	End Sub


	Private Sub UltraTextEditor_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
		' Runs after the editor leaves edit mode and puts back the black border set in
		' ApplyStyles.
		CType(sender, UltraTextEditor).Appearance.BorderColor = Color.Black
	End Sub

	Private Sub UltraTextEditor_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
		' Runs after the editor enters edit mode, so the orange border marks the field being
		' edited until AfterExitEditMode fires.
		CType(sender, UltraTextEditor).Appearance.BorderColor = Color.Orange
	End Sub


	''' <summary>
	''' The text comes from PrisaviaProject.slab_alpha, and CStr formats the Single using the current
	''' culture.
	''' </summary>
	Private Sub UpdateSlabAlpha(ByVal value As Single)
		'Update Input Value
		m_StructureControl.concreteModularRatioTxt.Text = CStr(ComSlabController.PRISAVIAManager.PrisaviaProject.slab_alpha)
	End Sub

#End Region

#Region " MainForm Delegates "

	'Event raised for showing in message in statusbar
	Public Delegate Sub ShowMessageEventHandler(ByVal msg As String)

#End Region

End Class
