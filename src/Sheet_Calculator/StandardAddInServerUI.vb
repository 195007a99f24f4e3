Imports Inventor

Namespace Sheet_Calculator
Partial Public Class StandardAddInServer

    Private Sub buildUI(ByVal firstTime As Boolean)
        If firstTime Then
            ' the client id is the Guid of this class, as in the add-in's manifest
            addInCLSIDString = GetType(StandardAddInServer).GUID.ToString("B").ToUpper

            ' define the buttons once, they live until Deactivate deletes them
            Dim controlDefs As ControlDefinitions = invApp.CommandManager.ControlDefinitions
            sheetCalculatorButton = controlDefs.AddButtonDefinition("Sheet Calculator", "GalvarixSheetCalculator", CommandTypesEnum.kQueryOnlyCmdType, addInCLSIDString, "Calculates the sheets needed for the assembly")
            createIPropertyButton = controlDefs.AddButtonDefinition("Create iProperty", "GalvarixCreateIProperty", CommandTypesEnum.kQueryOnlyCmdType, addInCLSIDString, "Adds the Calculate_Material iProperty to the assembly")
            manageMaterialsButton = controlDefs.AddButtonDefinition("Manage Materials", "GalvarixManageMaterials", CommandTypesEnum.kQueryOnlyCmdType, addInCLSIDString, "Manages the materials file and its sheet sizes")
            commands.AddRange({sheetCalculatorButton, createIPropertyButton, manageMaterialsButton})
        End If

        ' add the tab and the panel with the buttons to the assembly ribbon, no icons so the buttons show text
        galvarixAssyTab = invApp.UserInterfaceManager.Ribbons("Assembly").RibbonTabs.Add("Galvarix", "GalvarixAssyTab", addInCLSIDString)
        galvarixAssyPanel = galvarixAssyTab.RibbonPanels.Add("Galvarix Sheet Calculator", "GalvarixAssyPanel", addInCLSIDString)
        For Each button As ButtonDefinition In commands
            galvarixAssyPanel.CommandControls.AddButton(button, True)
        Next
    End Sub

End Class
End Namespace
