Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Sheet_Calculator
<ProgId("SheetCalculator.Sheet_Calculator")>
<Guid("474DAD0B-7DFB-454E-B72C-8FD7BA9F4DB9")>
Partial Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer

    ' Inventor application object.
    Private invApp As Inventor.Application

    Private galvarixAssyTab As RibbonTab = Nothing
    Private galvarixAssyPanel As RibbonPanel = Nothing

    Private WithEvents uiReset As UserInterfaceEvents = Nothing
    Private addInCLSIDString As String = Nothing

    Private WithEvents sheetCalculatorButton As ButtonDefinition = Nothing

    Private WithEvents createIPropertyButton As ButtonDefinition = Nothing
    Private WithEvents manageMaterialsButton As ButtonDefinition = Nothing

    Private commands As New List(Of Object)

    Private topLevelAssyDoc As AssemblyDocument

#Region "ApplicationAddInServer Members"

    Public Sub Activate(ByVal AddInSiteObject As Inventor.ApplicationAddInSite, ByVal FirstTime As Boolean) _
        Implements Inventor.ApplicationAddInServer.Activate

        ' Initialize Inventor application object.
        invApp = AddInSiteObject.Application

        ' Build user interface.
        buildUI(True)

        'handle reset
        uiReset = invApp.UserInterfaceManager.UserInterfaceEvents

    End Sub

    Private Sub uiReset_OnResetRibbonInterface(Context As NameValueMap) Handles uiReset.OnResetRibbonInterface
        Try
            buildUI(False)
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Galvarix Sheet Calculator")
        End Try
    End Sub

    Public Sub Deactivate() _
        Implements Inventor.ApplicationAddInServer.Deactivate

        Try
            ' Delete ui
            DeleteUI()

            'release com objects
            System.Runtime.InteropServices.Marshal.ReleaseComObject(invApp)
            invApp = Nothing
            System.GC.WaitForPendingFinalizers()
            System.GC.Collect()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub DeleteUI()
        'delete buttons
        For Each oCommand As Object In commands
            uiElementDelete(oCommand)
        Next

        'delete panel
        uiElementDelete(galvarixAssyPanel)

        'delete tab
        uiElementDelete(galvarixAssyTab)
    End Sub

    'Function fully deletes the Ui elements with error trapping to be called on deactivate
    Private Sub uiElementDelete(ByRef uiElement As Object)
        ' Errors are swallowed so that one failed delete does not stop the rest of the teardown.
        Try
            If uiElement IsNot Nothing Then
                uiElement.Delete()
                uiElement = Nothing
            End If
        Catch

        End Try
    End Sub

#End Region

    Private Sub CreateIprop() Handles createIPropertyButton.OnExecute
        Try
            'We only want to perform this action on assembly documents
            If invApp.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                topLevelAssyDoc = invApp.ActiveDocument
                'Check if the iproperty already exists
                Dim exists As Boolean = False
                ' Only existence is checked here, so an existing value is never overwritten.
                For Each oProperty As Inventor.Property In topLevelAssyDoc.PropertySets("User Defined Properties")
                    If oProperty.DisplayName = "Calculate_Material" Then
                        exists = True
                    End If
                Next
                'If it doesnt exist, create it
                If Not exists Then
                    ' The property is created as a Boolean False under the same name that
                    ' RecurseGetAllDimensions reads on part documents.
                    topLevelAssyDoc.PropertySets("User Defined Properties").Add(False, "Calculate_Material")
                End If

                'give instructions on what to do next
                MessageBox.Show("Property Created. Next next step is to add the Custom iProperty Calculate_Material to the bom view in Manage > Bill of Materials and specify the components to calculate the material for", "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else 'not assembly
                MessageBox.Show("This action can only be performed in an assembly document", "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' Only the null-reference error raised when no document is open is suppressed.
            If Not TypeOf ex Is NullReferenceException Then
                MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Private Sub Calculate() Handles sheetCalculatorButton.OnExecute
        Try
            topLevelAssyDoc = invApp.ActiveDocument

            'Create empty list with allsheets dimensions
            Dim allSheets As New List(Of Object())

            'define empty material and ss combos
            Dim materialAndThickness As New List(Of Object())

            If Not MaterialSettings.CheckSettingsFolderExists OrElse Not MaterialSettings.CheckSettingsFileExists Then
                Throw New Exception("Material file location has not been set, please run the Select Material File Location Action")
            End If

            Dim settings = MaterialSettings.ReadSettings
            If settings Is Nothing OrElse settings.Length < 1 Then
                Throw New Exception("Material file location has not been set, please run the Select Material File Location Action")
            End If

            ' An unsaved assembly has no path, and the save dialog folder and the output's first
            ' line both need one.
            If String.IsNullOrEmpty(topLevelAssyDoc.FullFileName) Then
                Throw New Exception("Please save the assembly before running this action")
            End If

            'read materials
            Dim materials = MaterialSettings.ReadMaterials

            'Recurse the doc structure and fill allsheets list
            RecurseGetAllDimensions(topLevelAssyDoc, allSheets)

            'get material and thickness combinations
            GetMaterialAndThicknessCombinations(allSheets, materialAndThickness)

            'sort combinations 
            materialAndThickness = materialAndThickness.OrderBy(Function(x) x(0)).ThenBy(Function(y) y(1)).ToList

            'define empty material and ss combos with no ss
            Dim combinationsMissingSS As New List(Of String)

            'define comibinations with ss
            Dim combinationsWithSS As New List(Of Object())

            'For each combination, check if there is a sheet size
            For Each materialAndT In materialAndThickness
                'Define sheet size to search for
                Dim sheetSize As String = ""

                'check each combinations to see if combination and thickness exists with a sheet size, if not, add it to the missing list
                For Each mts In materials
                    'get sheet size
                    Dim mat = mts.Split("|")(0)
                    Dim thk = mts.Split("|")(1)
                    Dim ss = mts.Split("|")(2)

                    'check material and thickness
                    If CDbl(thk) = materialAndT(1) AndAlso mat = materialAndT(0) Then
                        ' The first settings entry that matches wins, and later duplicates are
                        ' ignored.
                        sheetSize = ss
                        Exit For
                    End If
                Next

                If sheetSize = "" Then
                    ' An empty sheetSize means no settings entry matched this material and
                    ' thickness.
                    combinationsMissingSS.Add(materialAndT(1) & " thk " & materialAndT(0))
                Else
                    combinationsWithSS.Add({materialAndT(0), materialAndT(1), sheetSize})
                End If
            Next

            ' Output is produced only when every combination has a sheet size. Otherwise the
            ' missing ones are listed and nothing is written.
            If combinationsMissingSS.Count = 0 Then
                Dim qty As String = InputBox("Please enter the qty of this assembly", "Galvarix Material Calculator", 1)

                ' InputBox returns an empty string on cancel. Text that is not a number makes CInt
                ' below throw, and that error is shown by the handler.
                If Not String.IsNullOrEmpty(qty) Then
                    Dim sfd As New SaveFileDialog
                    sfd.DefaultExt = ".csv"
                    sfd.InitialDirectory = System.IO.Path.GetDirectoryName(topLevelAssyDoc.FullFileName)
                    sfd.Title = "Select where to save the output file"
                    sfd.Filter = "CSV Files|*.csv"
                    sfd.ShowDialog()

                    ' The dialog's result is not checked. A cancelled dialog leaves FileName
                    ' empty, which skips the write.
                    If Not String.IsNullOrEmpty(sfd.FileName) Then
                        System.IO.File.WriteAllLines(sfd.FileName, GetOutput(allSheets, combinationsWithSS, CInt(qty)))
                        Process.Start(sfd.FileName)
                    End If
                End If
            Else
                Dim message = "The following materials do not have sheet sizes assigned." & vbCrLf & "Please add them and assign a sheet size using the Add Material Action"

                For Each combination In combinationsMissingSS
                    message &= vbCrLf & combination
                Next

                MessageBox.Show(message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Only the null-reference error raised when no document is open is suppressed.
            If Not TypeOf ex Is NullReferenceException Then
                MessageBox.Show("Error - " & ex.Message, "Galvarix Material Calculator", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    Public Sub RecurseGetAllDimensions(iDoc As Document, ByRef allSheets As List(Of Object()))
        'If iPart we add to the list and then return, otherwise, recurse again for each component
        If iDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
            'Check if the property exists
            Dim exists As Boolean = False
            For Each oProperty As Inventor.Property In iDoc.PropertySets("User Defined Properties")
                If oProperty.DisplayName = "Calculate_Material" Then
                    exists = True
                End If
            Next

            'If it exists, then check the value, if its true, we continue
            If exists Then
                ' Parts are included only when their own Calculate_Material is True. Parts without
                ' the property are skipped.
                If iDoc.PropertySets("User Defined Properties")("Calculate_Material").Value = True Then
                    Dim compDef As ComponentDefinition = DirectCast(iDoc, PartDocument).ComponentDefinition

                    'Check if sheet metal
                    If iDoc.DocumentSubType.DocumentSubTypeID = "{9C464203-9BAE-11D3-8BAD-0060B0CE6BB4}" Then
                        allSheets.Add(GetDimensionsSheetMetal(compDef))
                    Else
                        allSheets.Add(GetDimensionsStandardPart(compDef))
                    End If
                End If
            End If
        Else
            ' Every occurrence adds its own entry, so a part placed three times counts three
            ' times. Subassemblies are walked the same way.
            For Each component As ComponentOccurrence In DirectCast(iDoc, AssemblyDocument).ComponentDefinition.Occurrences
                RecurseGetAllDimensions(component.Definition.Document, allSheets)
            Next
        End If
    End Sub

    Public Function GetDimensionsSheetMetal(sheetMetalDef As SheetMetalComponentDefinition) As Object()
        'Check if flat pattern is not null
        If sheetMetalDef.FlatPattern Is Nothing Then
            'Run unfold
            sheetMetalDef.Unfold()
            'Exit edit flat ppatern
            sheetMetalDef.FlatPattern.ExitEdit()
            'SAve the doc
            Try
                sheetMetalDef.Document.Save()
                sheetMetalDef.Document.Close(True)
            Catch
            End Try

            ' The top-level assembly is made active again because GetOutput takes the output
            ' file's first line from invApp.ActiveDocument.
            topLevelAssyDoc.Activate()
        End If

        'Get max and min for length and width
        Dim SheetLength As Double = Math.Max(sheetMetalDef.FlatPattern.Length, sheetMetalDef.FlatPattern.Width)
        ' FlatPattern sizes are in centimetres, and the return scales them by 10 to millimetres
        ' like the standard-part path.
        Dim SheetWidth As Double = Math.Min(sheetMetalDef.FlatPattern.Length, sheetMetalDef.FlatPattern.Width)

        'Add dimensions to list, thickness rounded
        Return {Math.Round(sheetMetalDef.Thickness.Value * 10, 2), Math.Round(SheetLength * 10, 2), Math.Round(SheetWidth * 10, 2), GetMaterialFromPartDoc(sheetMetalDef.Document)}
    End Function

    Public Function GetDimensionsStandardPart(partDef As PartComponentDefinition) As Object()
        'Get extents
        Dim x As Double = partDef.RangeBox.MaxPoint.X - partDef.RangeBox.MinPoint.X
        Dim y As Double = partDef.RangeBox.MaxPoint.Y - partDef.RangeBox.MinPoint.Y
        Dim z As Double = partDef.RangeBox.MaxPoint.Z - partDef.RangeBox.MinPoint.Z

        'Make thk min and check what the other sizes are
        Dim dimensions As Double() = {x, y, z}
        Dim thk As Double = dimensions.Min
        Dim maxSize As Double = dimensions.Max

        Dim ss As Double = 0
        ' The width is the dimension that equals neither the largest nor the smallest. When two
        ' dimensions are equal, none qualifies and the fallback below decides.
        If x <> maxSize AndAlso x <> thk Then
            ss = x
        ElseIf y <> maxSize AndAlso y <> thk Then
            ss = y
        ElseIf z <> maxSize AndAlso z <> thk Then
            ss = z
        End If

        If ss = 0 Then
            Dim countOfMax As Integer = dimensions.Where(Function(size) size = maxSize).Count
            ' Equal dimensions are compared exactly. For 2 x 10 x 10 the width is 10. For 2 x 2 x
            ' 10, or a cube, the width equals the thickness.
            If countOfMax = 2 Then
                ss = maxSize
            Else
                ss = thk
            End If
        End If

        ' The layout is {thickness, length, width, material}, and every later lookup indexes into
        ' it. Lengths are in Inventor's internal centimetres, so * 10 gives millimetres. For
        ' example, a 0.3 x 50 x 120 cm box gives {3, 1200, 500, material}.
        Return {Math.Round(thk * 10, 2), Math.Round(maxSize * 10, 2), Math.Round(ss * 10, 2), GetMaterialFromPartDoc(partDef.Document)}
    End Function

    Public Function GetMaterialFromPartDoc(iDoc As PartDocument) As String
        Return iDoc.ActiveMaterial.DisplayName
    End Function

    Public Sub GetMaterialAndThicknessCombinations(ByRef allSheets As List(Of Object()), ByRef combinations As List(Of Object()))
        'Loop through all sheets
        For Each sheet As Object() In allSheets
            'if the material and thickness is not found in the combinations list, add it
            Dim material As String = sheet(3)
            Dim thickness As Double = sheet(0)
            ' Material and thickness are matched exactly. Thickness is already rounded to 2
            ' decimals, so tiny modelling differences fall into the same group.
            Dim counter As Integer = combinations.Where(Function(mAndt) mAndt(0) = material AndAlso mAndt(1) = thickness).Count
            If counter <= 0 Then
                combinations.Add({material, thickness})
            End If
        Next
    End Sub

    Public Function GetOutput(allSheets As List(Of Object()), maAndTandSS As List(Of Object()), productQty As Integer) As String()
        'Define empty output list
        Dim output As New List(Of String)

        output.Add(invApp.ActiveDocument.FullFileName)
        output.Add("Qty," & productQty)

        'Loop through the maand tand ss list
        For Each combination As Object() In maAndTandSS
            'Add header
            output.Add("")
            output.Add("")

            'Set variables for the combination
            Dim sheetSize As String = combination(2)
            Dim thickness As Double = combination(1)
            Dim material As String = combination(0)

            output.Add("Material: " & material)
            output.Add("Thickness: " & thickness)
            output.Add("Sheet Size: " & sheetSize)

            'Get sheet length and width
            Dim sheetLength As Double = sheetSize.ToUpper.Trim.Replace(" ", "").Split("X").First
            ' Sheet size text is read as "length x width" with case and spaces ignored, so "2500 x
            ' 1250" gives length 2500 and width 1250.
            Dim sheetWidth As Double = sheetSize.ToUpper.Trim.Replace(" ", "").Split("X").Last

            'Create counter for number of sheets, starts at 1
            Dim sheetCounter As Integer = 1

            'Create a holder for the current fill length and width for the current sheet
            Dim currentSheetFillLength As Double
            Dim currentSheetFillWidth As Double
            Dim currentSheetNewRow As Boolean = True

            'Get all components for the material and thickness (with quantity)
            Dim componentsOfMandT As List(Of Object()) = GetSheetsFromMaterialAndThickness(allSheets, {material, thickness}, productQty)

            'Set the current fill to the full space of the sheet
            currentSheetFillLength = sheetLength
            currentSheetFillWidth = sheetWidth

            'Define probably not necessary variable to make sure components fit
            Dim componentsFit As Boolean = True

            'Check if any components are longer or wider than the sheet, add error message to output if so
            Dim component As Object() = componentsOfMandT(0)
            ' Index 0 is the longest piece because of the descending length sort. Widths are not
            ' sorted that way, so the width check takes the maximum over all pieces.
            If CDbl(component(1)) > sheetLength Then
                componentsFit = False
                output.Add("ERROR - Sheet length is too small to fit the biggest component")
            End If
            If componentsOfMandT.Max(Function(c) CDbl(c(2))) > sheetWidth Then
                componentsFit = False
                output.Add("ERROR - Sheet width is too small to fit the biggest component")
            End If

            'Define lists for cutting list and holder for length of smallest sheet width
            Dim cuttingList As New List(Of String)
            Dim cuttingListCounters As New Dictionary(Of String, Integer)
            ' This tracks the widest piece in the current row, and it is reset for each
            ' combination.
            Dim cuttingListsheetWidth As Double = 0

            If componentsFit Then 'only do another loop if we are sure each component fits

                'Loop through all materials and thicknesses (with Qty)
                Do Until componentsOfMandT.Count <= 0

                    'check if this is a new row
                    If currentSheetNewRow Then
                        'add new row to cutting list
                        cuttingList.Add("")
                        cuttingList.Add("Sheet " & sheetCounter)

                        'reset remaining length and width to the full space of the sheet
                        currentSheetFillLength = sheetLength
                        currentSheetFillWidth = sheetWidth

                        'clear dictionary
                        cuttingListCounters.Clear()

                        'set new row to false
                        currentSheetNewRow = False
                    End If

                    'Get the sheet length and width, and add to new row to cutting length
                    component = componentsOfMandT(0)
                    Dim currentComponentLength = CDbl(component(1))
                    Dim currentComponentWidth = CDbl(component(2))

                    'Define variable to check if item fits
                    Dim itFits As Boolean = False

                    'Logic: If the part fits, then remove the length and width from the current sheet fill sizes, update cutting list lengths for smallest width and move to next component
                    'if it doesnt fit, check if the length of the component fits, if it does, then subtract the width of the smallest component in the row and check if the component fits again

                    'Loop twice to check if the component fits or if we need to go to a new row
                    For counter As Integer = 1 To 2
                        ' This is shelf packing: pieces fill a row along the sheet length and are
                        ' never rotated. If a piece doesn't fit, the row is closed, the row's
                        ' widest piece is taken off the remaining width, and the second pass
                        ' retries at full length. For example, on a 2500 x 1250 sheet, two 1200 x
                        ' 600 pieces fill row one, leaving 100 of length. A third piece of 1200 x
                        ' 500 then fails, so the width drops to 650 and the piece fits in row two.
                        If currentSheetFillLength >= currentComponentLength AndAlso currentSheetFillWidth >= currentComponentWidth Then
                            'component fits, remove length and width from current sheet fill size
                            itFits = True
                            ' The row's height is its widest piece, because pieces in a row can
                            ' differ in width.
                            cuttingListsheetWidth = Math.Max(cuttingListsheetWidth, currentComponentWidth)
                            currentSheetFillLength -= currentComponentLength

                            Exit For
                        Else
                            ' If the second pass also fails, itFits stays False and the piece
                            ' stays at index 0. The sheet is closed and the piece is retried on a
                            ' fresh sheet. The size checks above mean it always fits there, so the
                            ' loop ends.
                            If Not itFits Then
                                'it doesn't fit, remove the min width from the current sheet fill width and add the width of the min length comp
                                currentSheetFillWidth -= cuttingListsheetWidth
                                cuttingListsheetWidth = 0
                                currentSheetFillLength = sheetLength
                            End If

                        End If
                    Next

                    'if it fits, add it to the list and it to the counter dictionary
                    If itFits Then
                        If cuttingListCounters.Keys.Contains(currentComponentLength & " x " & currentComponentWidth) Then
                            cuttingListCounters(currentComponentLength & " x " & currentComponentWidth) += 1
                        Else
                            cuttingListCounters.Add(currentComponentLength & " x " & currentComponentWidth, 1)
                        End If

                        'We have added it to the cutting list, so remove it from the combos of M and T
                        componentsOfMandT.RemoveAt(0)

                    End If

                    'check if the component fits or if its the last component, then ad a new row to the cutting list detailing the row
                    If Not itFits OrElse componentsOfMandT.Count = 0 Then
                        'set new row to true
                        currentSheetNewRow = True

                        'add sheet to counter
                        sheetCounter += 1

                        ' currentSheetNewRow actually starts a new sheet, and sheetCounter is
                        ' raised once per closed sheet. Because the counter starts at 1, the total
                        ' written is sheetCounter - 1.
                        cuttingList.Add("Cut Size,Qty")
                        For Each keyVal In cuttingListCounters
                            cuttingList.Add(keyVal.Key & "," & keyVal.Value)
                        Next
                    End If
                Loop

                'add number of sheets required to the output
                output.Add("Total Sheets Required = " & sheetCounter - 1)

                'add the cutting list to the output
                output.AddRange(cuttingList)
            End If
        Next

        Return output.ToArray
    End Function

    Public Function GetSheetsFromMaterialAndThickness(allSheets As List(Of Object()), materialAndThickness As Object(), productQty As Integer) As List(Of Object())
        Dim sheets As New List(Of Object())

        For Each sheet As Object() In allSheets
            ' The two arrays use different layouts: a sheet is {thickness, length, width,
            ' material}, while a combination is {material, thickness}.
            If sheet(0) = materialAndThickness(1) AndAlso sheet(3) = materialAndThickness(0) Then
                ' Each entry is repeated by the assembly quantity. For example, a part placed
                ' twice with a qty of 3 yields 6 pieces.
                For x As Integer = 1 To productQty
                    sheets.Add(sheet)
                Next
            End If
        Next

        ' Pieces are sorted longest first and then narrowest first within the same length.
        ' GetOutput depends on index 0 being the longest.
        Return sheets.OrderByDescending(Function(x) x(1)).ThenBy(Function(y) y(2)).ToList
    End Function

    Private Sub MaterialManager() Handles manageMaterialsButton.OnExecute
        Try
            Dim materialManagerObj As New MaterialManagerForm
            materialManagerObj.invApp = invApp
            materialManagerObj.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Galvarix Sheet Calculator")
        End Try
    End Sub
End Class
End Namespace
