' STAND-IN host: does Inventor's part for the add-in and no more. It opens the assembly file named on
' the command line as the active document, gives the application a few asset-library materials,
' loads the add-in that the .addin manifest beside it names, shows one button per command control of
' the ribbon (a click executes that button's definition) and deactivates the add-in on close.
Imports System.IO
Imports System.Windows.Forms

Module Host
    Sub Main(args As String())
        Dim app As New Inventor.Application
        Dim library As New Inventor.AssetLibrary
        For Each name In {"Aluminium 5052", "Stainless Steel 304", "Steel, Mild"}
            library.MaterialAssets.Add(New Inventor.MaterialAsset With {.DisplayName = name})
        Next
        app.AssetLibraries.Add(library)
        app.Documents.Open(args(0)).Activate()

        ' the manifest names the assembly and the class to create
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim manifest = XDocument.Load(Directory.GetFiles(folder, "*.addin")(0)).Root
        Dim classId As New Guid(manifest.Element("ClassId").Value)
        Dim addInType = Reflection.Assembly.LoadFrom(Path.Combine(folder, manifest.Element("Assembly").Value)).GetTypes().First(Function(t) t.GUID = classId)
        Dim addIn As Inventor.ApplicationAddInServer = Activator.CreateInstance(addInType)
        addIn.Activate(New Inventor.ApplicationAddInSite(app), True)

        Dim window As New Form With {.Text = "Inventor (stand-in) - " & Path.GetFileName(args(0)), .Width = 520, .Height = 120}
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        For Each ribbonTab In app.UserInterfaceManager.Ribbons("Assembly").RibbonTabs
            For Each panel In ribbonTab.RibbonPanels
                For Each control In panel.CommandControls
                    Dim definition = control.ControlDefinition
                    Dim button As New Button With {.Text = definition.DisplayName, .AutoSize = True}
                    AddHandler button.Click, Sub() definition.Execute()
                    bar.Controls.Add(button)
                Next
            Next
        Next
        window.Controls.Add(bar)
        AddHandler window.FormClosed, Sub() addIn.Deactivate()
        Application.Run(window)
    End Sub
End Module
