Imports Infragistics.Win.UltraWinEditors

' The structure, loading and design tabs, edited through their controls in the unlocked main window.
<Collection("Program state")>
Public Class InputTabsTests

    ' The main window as the program starts it: default code and locale, no project yet.
    Private Shared Function Start() As ComSlabApp.MainForm
        ' Tests in the collection share ProjectManager and MessageManager. Clearing the project
        ' and resetting the code, locale and IsSecondTime returns that state to what a program
        ' start has.
        ProjectManager.Project = Nothing
        ProjectManager.CurrentDesignCode = ProjectManager.Defaults.GetDesignCode(ProjectManager.Defaults.DefaultDesignCode)
        ProjectManager.CurrentLocal = ProjectManager.CurrentDesignCode.GetLocale(ProjectManager.CurrentDesignCode.DefaultLocale)
        MessageManager.IsSecondTime = False
        Return Ui.StartUnlocked()
    End Function

    ' Closes the window and leaves no project behind, so the next window starts as the program does.
    Private Shared Sub Close()
        Ui.Close()
        ProjectManager.Project = Nothing
    End Sub

    ' Chooses a list entry by the text the user sees.
    Private Shared Sub Pick(box As UltraComboEditor, text As String)
        ' The first item whose DisplayText matches is selected. First throws when no item matches,
        ' so a missing entry fails the test.
        box.SelectedIndex = Enumerable.Range(0, box.Items.Count).First(Function(i) box.Items(i).DisplayText = text)
        ' DoEvents lets the selection's handlers run before the caller reads the project.
        Application.DoEvents()
    End Sub

    Private Shared Function Field(Of T)(owner As Object, name As String) As T
        ' The private instance field of that name is read and cast to T. If the field is absent,
        ' GetField returns Nothing and the call on it throws.
        Return CType(owner.GetType().GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(owner), T)
    End Function

    ' Types a value into a grid cell and commits it, as the user does.
    Private Shared Sub Type(grid As Infragistics.Win.UltraWinGrid.UltraGrid, row As Integer, column As String, text As String)
        ' The grid must hold exactly one DataGridView child. The edit selects the cell, begins
        ' editing, sets the editor's text, ends the edit to commit it and then pumps messages.
        Dim view = grid.Controls.OfType(Of DataGridView).Single()
        view.CurrentCell = view.Rows(row).Cells(column)
        view.BeginEdit(True)
        view.EditingControl.Text = text
        view.EndEdit()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub StructureLoadingAndDesignInputsReachTheProjectAndRedrawTheGraphs()
        Ui.Run(Sub()
                   Dim main = Start()
                   Try
                       Dim s = main.m_StructureControl, slabData = ProjectManager.Project.ComdeckStructure
                       Assert.Equal("S350", s.sheetingYieldCbx.Text)
                       Assert.Equal(slabData.MeshOrFiber.Mesh_type, s.meshTypeCbx.Text)
                       ' DoAnalyse is set True first, so the test can see that editing the span
                       ' clears it.
                       ProjectManager.DoAnalyse = True
                       s.spanLength1Txt.Text = "3.2"
                       Assert.Equal(3.2, slabData.Span.Span1)
                       Assert.False(ProjectManager.DoAnalyse)
                       Pick(s.sheetingThkCbx, "1.2")
                       Pick(s.studsDiaCbx, "19 mm")
                       Assert.Equal({1.2, 19}, {slabData.Sheeting.Thickness, CDbl(slabData.Studs.Stud_dia)})
                       ' The cross-section graph's private slab and deckTxt fields show whether
                       ' the thickness and stud choices were redrawn.
                       Dim slab = Field(Of Sci.Graphics.SciGDeckSlab)(main.m_CrossSectionGraph, "slab")
                       Assert.False(slab.Deck.GetBounds().IsEmpty)
                       Assert.True(slab.StudInfo.Visible)
                       Assert.Equal("MelneNia 60 - 1.2 mm.", Field(Of GLib.GDrawing.GElement.GText)(main.m_CrossSectionGraph, "deckTxt").Text)

                       ' The default mesh's cover warning holds the first move only.
                       main.m_MainUltraTab.SelectedTab = main.m_LoadingTab.Tab
                       ' The first tab change must be refused and leave rows in the message grid.
                       ' The repeat must go through.
                       Assert.Equal(main.m_StructuresTab.Tab, main.m_MainUltraTab.SelectedTab)
                       Assert.NotEmpty(Field(Of Infragistics.Win.UltraWinGrid.UltraGrid)(main.m_MessageControl, "_m_Grid").Rows)
                       main.m_MainUltraTab.SelectedTab = main.m_LoadingTab.Tab
                       Assert.Equal(main.m_LoadingTab.Tab, main.m_MainUltraTab.SelectedTab)
                       Dim l = main.m_LoadingControl, loading = ProjectManager.Project.Loading
                       l.imposedTxt.Text = "5.5"
                       ' The count is set to 2 before typing, so grid row index 1, the second
                       ' parallel load, exists when its dead load is entered.
                       l.NumberOfParallelLoadsTxt.Text = "2"
                       Type(Field(Of Infragistics.Win.UltraWinGrid.UltraGrid)(l, "_parallelLoadingGrid"), 1, "Parallel_dead", "3.5")
                       Assert.Equal(5.5, loading.UDL.ILoad_Ilo)
                       Assert.Equal(2, loading.ParallelLoads.Count)
                       Assert.Equal(3.5, loading.ParallelLoads(1).Parallel_dead)
                       ' The loading graph's parallel layer must hold one child for each parallel
                       ' load.
                       Assert.Equal(2, Field(Of GLib.GDrawing.GElement.GLayer)(main.m_LoadingGraph, "parallelLayer").Children.Length)

                       main.m_MainUltraTab.SelectedTab = main.m_DesignTab.Tab
                       ' Reaching the design tab must leave no error messages from the inputs
                       ' above.
                       Assert.Empty(MessageManager.ErrorList.Select(Function(m) m.Description))
                       Dim d = main.m_DesignControl, design = ProjectManager.Project.Design
                       d.constructionStage1Txt.Text = "200"
                       Pick(d.fireResistanceCb, "90")
                       Pick(d.shearDesignMethodCb, "m-k method")
                       Assert.Equal(200, design.DeflictionLimit.ILoad_Cdl)
                       Assert.Equal(90, design.FireDes.Fire_Prd)
                       ' Choosing the m-k method is expected to store LongShear_Meth as 0.
                       Assert.Equal(0, design.FireDes.LongShear_Meth)
                       Assert.Equal(main.m_DesignTab.Tab, main.m_MainUltraTab.SelectedTab)
                   Finally
                       Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ABadInputIsListedAndKeepsTheTab()
        Ui.Run(Sub()
                   Dim main = Start()
                   Try
                       main.m_StructureControl.spanLength1Txt.Text = "-3"
                       ' The negative span must keep the Structures tab on both attempts, so this
                       ' block lasts beyond the first move.
                       For Each attempt In {1, 2}
                           main.m_MainUltraTab.SelectedTab = main.m_LoadingTab.Tab
                           Assert.Equal(main.m_StructuresTab.Tab, main.m_MainUltraTab.SelectedTab)
                       Next
                       Dim rows = Field(Of Infragistics.Win.UltraWinGrid.UltraGrid)(main.m_MessageControl, "_m_Grid").Rows
                       ' The grid must list an Error row for property Span1. Focusing the span box
                       ' must then put its label into the info control.
                       Assert.Contains(rows, Function(r) CStr(r.Cells("Type").Value) = "Error" AndAlso CStr(r.Cells("PropertyName").Value) = "Span1")
                       main.m_StructureControl.spanLength1Txt.Focus()
                       Application.DoEvents()
                       Assert.Contains("Span length 1", CStr(main.m_infoControl.m_UltraMessageLbl.Value))
                   Finally
                       Close()
                   End Try
               End Sub)
    End Sub

    ' A change of profile keeps the fire period chosen, and a fibre slab its own Eurocode fire method.
    <Fact>
    Public Sub AProfileChangeKeepsTheFireDesign()
        Ui.Run(Sub()
                   Dim main = Start()
                   Try
                       Dim s = main.m_StructureControl, fire = ProjectManager.Project.Design.FireDes
                       ' The fire period is chosen before any profile change. After switching to
                       ' fibre and back, Fire_Meth must equal the fibre type's default method and
                       ' the list must offer three periods.
                       Pick(main.m_DesignControl.fireResistanceCb, "90")
                       Pick(s.sheetingProfileCbx, "MelneNia 80")
                       Assert.Equal(90, fire.Fire_Prd)
                       Pick(s.meshOrFiberCbx, "Fibre")
                       Pick(s.sheetingProfileCbx, "MelneNia 60")
                       Assert.Equal(ProjectManager.CurrentDesignCode.GetReinforcementType("Fibre").FireDesignDefaults.DefaultFireDesignMethod, fire.Fire_Meth)
                       Assert.Equal(3, main.m_DesignControl.fireResistanceCb.Items.Count)
                   Finally
                       Close()
                   End Try
               End Sub)
    End Sub
End Class
