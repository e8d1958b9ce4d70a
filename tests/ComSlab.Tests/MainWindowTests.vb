
''' <summary>
''' Checks that the main window stays hidden until its registration dialog raises IsValid, then
''' shows four tabs, a tool for each design code and for the current code and locale, and a deck
''' with nonempty bounds; the Finally closes all forms so later tests start clean.
''' </summary>
<Collection("Program state")>
Public Class MainWindowTests

    <Fact>
    Public Sub BehindTheLicenceCheckTheMainWindowShowsItsTabsToolsAndCrossSection()
        Ui.Run(Sub()
                   Dim main As New ComSlabApp.MainForm
                   main.Show()
                   Application.DoEvents()
                   ' Showing the main window first opens the registration dialog, which keeps it
                   ' hidden.
                   Assert.False(main.Visible)
                   Dim registration = Application.OpenForms.OfType(Of ComSlabApp.Dialogs.RegForms.PackageRegistrationDialog_MelneNia).Single()
                   Ui.Raise(registration, "IsValid")
                   Try
                       Assert.True(main.Visible)
                       Assert.Equal(4, main.m_MainUltraTab.Tabs.Count)
                       Dim keys = main.m_ToolbarsManager.Tools.Select(Function(t) t.Key).ToList()
                       For Each code In ProjectManager.DesignCodeList
                           Assert.Contains(code & "_toolBtn", keys)
                       Next
                       Assert.Contains(ProjectManager.CurrentDesignCode.Name & "_" & ProjectManager.CurrentLocal.Name & "_toolBtn", keys)
                       ' The slab is read from the graph's nonpublic field because the graph does
                       ' not expose it.
                       Dim slab = CType(GetType(ComSlabApp.CrossSectionGraph).GetField("slab", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(main.m_CrossSectionGraph), Sci.Graphics.SciGDeckSlab)
                       Assert.False(slab.Deck.GetBounds().IsEmpty)
                   Finally
                       Ui.Close()
                   End Try
               End Sub)
    End Sub
End Class
