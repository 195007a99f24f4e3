Imports Inventor
Imports Tests.Host

Public Class RibbonTests
    ''' <summary>
    ''' The active document is an assembly of one standard part without Calculate_Material, so
    ''' Activate runs with an assembly open and the ribbon is built once.
    ''' </summary>
    Private ReadOnly host As New Host("top.iam|part.ipt", "part.ipt|Material=Steel|RangeBox=0,0,0,1,2,3")

    <Fact>
    Sub ActivateBuildsTabPanelAndButtons()
        Dim panel = host.Tabs.Single.RibbonPanels.Single
        Assert.Equal({"Sheet Calculator", "Create iProperty", "Manage Materials"}, panel.CommandControls.Select(Function(c) c.ControlDefinition.DisplayName))
    End Sub

    <Fact>
    Sub ResetPutsTheRibbonBackWithoutNewDefinitions()
        host.App.UserInterfaceManager.ResetRibbonInterface()
        Assert.Equal(3, host.Tabs.Single.RibbonPanels.Single.CommandControls.Count)
        ' The stub's ControlDefinitions accepts duplicates, so three (not six) proves the reset
        ' rebuilt only the tab, panel and controls and added no new button definitions.
        Assert.Equal(3, host.App.CommandManager.ControlDefinitions.Count)
    End Sub

    <Fact>
    Sub DeactivateDeletesButtonsPanelAndTab()
        Dim tab = host.Tabs.Single
        ' the stand-in is no COM object, so ReleaseComObject's error is shown after the ribbon is gone
        Dim seen = Answer(AddressOf host.Server.Deactivate, Press("OK"))
        Assert.Contains("Value must be a Com object", seen.Single)
        Assert.Empty(host.App.CommandManager.ControlDefinitions)
        Assert.Empty(tab.RibbonPanels)
        Assert.Empty(host.Tabs)
    End Sub

    <Fact>
    Sub CreateIPropertyAddsCalculateMaterialOnce()
        ' Each click meets exactly one dialog, and the stub's PropertySet would accept a
        ' duplicate, so the single property afterwards shows the second click skipped adding it.
        For Each time In {1, 2}
            Assert.StartsWith("Property Created", host.Click("Create iProperty", Press("OK")).Single)
        Next
        Dim prop = host.App.ActiveDocument.PropertySets("User Defined Properties").Single
        Assert.Equal({"Calculate_Material", False}, {prop.DisplayName, prop.Value})

        ' With a part active, the same button refuses instead of adding the property.
        host.App.Documents.Open(Path.Combine(host.Folder, "part.ipt")).Activate()
        Assert.Equal("This action can only be performed in an assembly document", host.Click("Create iProperty", Press("OK")).Single)
    End Sub
End Class
