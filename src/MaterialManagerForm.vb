Imports Inventor

''' <summary>
''' invApp must be set before Add is clicked, because AddButton_Click reads the libraries and the
''' active document from it.
''' </summary>
Public Class MaterialManagerForm
    Public invApp As Inventor.Application

    Private Sub MaterialFileButton_Click(sender As Object, e As EventArgs) Handles MaterialFileButton.Click
        Try
            ' opens the folder selection dialog box, reading and writing the settings file to the user defined location
            Dim folderBrowserDialog1 As New FolderBrowserDialog
            folderBrowserDialog1.Description = "Select folder to read/write standard materials file from/to"
            folderBrowserDialog1.ShowDialog()
            ' Only a non-empty path is stored. The file lookups read My.Settings directly, so they
            ' use the new folder at once.
            If Not folderBrowserDialog1.SelectedPath Is Nothing AndAlso Not String.IsNullOrEmpty(folderBrowserDialog1.SelectedPath) Then
                My.Settings.MaterialsLocation = folderBrowserDialog1.SelectedPath
                My.Settings.Save()
                ' If the chosen folder has no materials file, the list keeps its previous entries.
                If MaterialSettings.CheckSettingsFileExists = True Then
                    ' reads the materials data and adds to the listbox
                    Me.MaterialsListBox.Items.Clear()
                    Me.MaterialsListBox.Items.AddRange(MaterialSettings.ReadMaterials)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MaterialManagerForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If MaterialSettings.CheckSettingsFileExists = True Then
                ' reads the materials data and adds to the listbox
                Me.MaterialsListBox.Items.Clear()
                Me.MaterialsListBox.Items.AddRange(MaterialSettings.ReadMaterials)
            End If
        Catch ex As Exception
            MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        ' gets the material selected and passes it to the remove from materials list function
        Try
            If Me.MaterialsListBox.SelectedItem IsNot Nothing Then
                If MaterialSettings.CheckSettingsFileExists = True Then
                    ' The list item is the raw file line, which is what RemoveMaterial matches
                    ' against.
                    Dim selectedMaterial As String = CType(Me.MaterialsListBox.SelectedItem, String)
                    Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete material " & selectedMaterial, "Galvarix Material Calculator", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        MaterialSettings.RemoveMaterial(selectedMaterial)
                        ' reads the materials data and adds to the listbox
                        Me.MaterialsListBox.Items.Clear()
                        Me.MaterialsListBox.Items.AddRange(MaterialSettings.ReadMaterials)
                        ' success popup
                        MessageBox.Show("Material Deleted", "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Try
            ' creates list of unique materials from the loaded asset libraries and the active document
            Dim materialList As New List(Of String)
            For Each assetLib As AssetLibrary In invApp.AssetLibraries
                For Each asset As MaterialAsset In assetLib.MaterialAssets
                    If Not materialList.Contains(asset.DisplayName) Then materialList.Add(asset.DisplayName)
                Next
            Next

            ' Anything that is not a part is treated as an assembly, so the active document must
            ' be a part or an assembly. Otherwise the exception ends up in the error box below.
            Call RecurseGetMaterials(materialList, invApp.ActiveDocument)

            ' take the list of materials and sort them
            materialList.Sort()

            ' show the form to add a material to the standard materials file
            Dim addForm As New AddMaterialForm
            addForm.Owner = Me
            addForm.materials = materialList
            addForm.ShowDialog()

            ' add the new material to the materials folder
            If Not addForm.addMaterial = Nothing Then
                MaterialSettings.AddNewMaterial(CType(addForm.thkness, Double), addForm.sheetSize, addForm.addMaterial)
                ' reads the materials data and adds to the listbox
                Me.MaterialsListBox.Items.Clear()
                Me.MaterialsListBox.Items.AddRange(MaterialSettings.ReadMaterials)
            End If

        Catch ex As Exception
            MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub RecurseGetMaterials(ByRef materialList As List(Of String), iDoc As Inventor.Document)
        ' if it is a part document get the material and add the unique name to the materials list
        If iDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
            Dim partDoc As PartDocument = iDoc
            Dim activeMat As String = partDoc.ActiveMaterial.DisplayName
            If Not materialList.Contains(activeMat) Then materialList.Add(activeMat)
        Else
            Dim asmDoc As AssemblyDocument = iDoc
            ' recurse down the assembly heirarchy until all part files have been found and their materials added to the materials list
            For Each occ As ComponentOccurrence In asmDoc.ComponentDefinition.Occurrences
                ' A part used in several places is visited once per occurrence, and the Contains
                ' check keeps each name only once.
                RecurseGetMaterials(materialList, occ.Definition.Document)
            Next
        End If
    End Sub

End Class

''' <summary>
''' Every call builds the path from the current MaterialsLocation setting, so changing the setting
''' redirects all reads and writes immediately.
''' </summary>
Public Class MaterialSettings
    Private Shared ReadOnly Property settingsLocation As String
        Get
            Return My.Settings.MaterialsLocation
        End Get
    End Property
    ''' <summary>
    ''' The leading backslash lets every path here be built as the folder from settings joined
    ''' directly to this name, so the stored folder should not end with a separator.
    ''' </summary>
    Private Shared materialFileName As String = "\Galvarix Materials.txt"

    Public Shared Function CheckSettingsFolderExists() As Boolean
        ' checks if the settings folder exists, creating it if not
        CheckSettingsFolderExists = False
        If IO.Directory.Exists(settingsLocation) Then
            CheckSettingsFolderExists = True
        Else
            ' The function returns True either way. A failed create throws instead of returning
            ' False.
            IO.Directory.CreateDirectory(settingsLocation)
            CheckSettingsFolderExists = True
        End If
    End Function

    Public Shared Function CheckSettingsFileExists() As Boolean
        ' checks if the settings file  exists
        CheckSettingsFileExists = False
        If IO.File.Exists(settingsLocation & materialFileName) Then
            CheckSettingsFileExists = True
        End If
    End Function

    Public Shared Function ReadSettings() As String()
        ' reads the whole material settings file and returns each line as it's own array item
        ReadSettings = IO.File.ReadAllLines(settingsLocation & materialFileName)
    End Function

    Public Shared Sub WriteSettings(settings As String())
        ' writes the specified settings collection to the materials settings file
        IO.File.WriteAllLines(settingsLocation & materialFileName, settings)
    End Sub

    ''' <summary>
    ''' Every line is returned, blank ones included, and AddNewMaterial expects each line to have
    ''' three fields.
    ''' </summary>
    Public Shared Function ReadMaterials() As String()
        ' returns a collection of only the material settings
        ReadMaterials = IO.File.ReadAllLines(settingsLocation & materialFileName)
    End Function

    Public Shared Sub AddNewMaterial(thickness As Double, sheetSize As String, name As String)
        ' adds a new material to the materials settings file
        ' cleans the sheet size to lower case and no spaces
        sheetSize = sheetSize.ToLower.Replace(" ", "").Trim

        If CheckSettingsFileExists() Then
            ' reads the current settings
            Dim settings As List(Of String) = ReadMaterials.ToList
            Dim NewSetting As Boolean = True

            ' check if the material already exists, if so do you really want to over write
            Dim replaceList As New List(Of String)
            For Each setting As String In settings
                ' gets each materials settings
                Dim matName As String = setting.Split("|"c)(0)
                Dim thkness As String = setting.Split("|"c)(1)
                Dim matSheetSize As String = setting.Split("|"c)(2)

                ' A line counts as a duplicate only when both the thickness and the name match,
                ' and the name match is case-sensitive. Each line must have three "|" fields with
                ' a numeric thickness, or the lookup or the conversion throws.
                If CType(thkness, Double) = thickness Then
                    If matName = name Then
                        Dim result As DialogResult = MessageBox.Show("Below material already exists, do you want to replace it?" & vbCrLf & "Name: " & matName & vbCrLf & "Thickness: " & thkness & vbCrLf & "LxW: " & matSheetSize,
                                                                    "Galvarix Material Calculator", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                        If result = DialogResult.Yes Then
                            replaceList.Add(setting)
                            NewSetting = True
                        Else
                            NewSetting = False
                        End If
                    End If
                End If
            Next

            ' removes the settings user says yes to replace
            If NewSetting = True Then
                ' removes the old setting
                For Each item As String In replaceList
                    ' removes the setting to be replaced
                    settings.Remove(item)
                Next
                ' add the new or replacement setting
                settings.Add(name.Trim & "|" & CType(thickness, String).Trim & "|" & sheetSize.Trim)

                ' write the new settings to file
                IO.File.WriteAllLines(settingsLocation & materialFileName, settings.ToArray)
                ' success popup
                MessageBox.Show("Material Added", "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Else
                ' When the user declines, the file is rewritten with its existing lines and
                ' nothing is added.
                IO.File.WriteAllLines(settingsLocation & materialFileName, settings.ToArray)
            End If
        Else
            ' created the new file and write the setting to it
            IO.File.WriteAllLines(settingsLocation & materialFileName, New String() {name.Trim & "|" & CType(thickness, String).Trim & "|" & sheetSize.Trim})
        End If
    End Sub

    Public Shared Sub RemoveMaterial(remMaterial As String)
        ' removes a material from the list and re-write the materials settings file
        Dim settings As List(Of String) = ReadMaterials.ToList
        ' Only the first exact match of the whole line is removed, so an identical duplicate line
        ' stays in the file.
        settings.Remove(remMaterial)

        ' re-writes the materials settings file
        IO.File.WriteAllLines(settingsLocation & materialFileName, settings.ToArray)
    End Sub
End Class
