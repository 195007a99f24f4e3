' STAND-IN for the Autodesk Inventor API. Inventor is a whole CAD program and is not rebuilt here:
' these are only the types and members that the add-in calls, plus what a host needs to drive it
' (open a document, execute a button, reset the ribbon). Documents come from plain text files:
' an assembly (.iam) lists one occurrence a line, the relative path of a part or sub-assembly file;
' a part (.ipt) holds Key=Value lines: Material, either RangeBox=minX,minY,minZ,maxX,maxY,maxZ or,
' for sheet metal, Thickness and FlatSize=LengthxWidth (with FlatPattern=False when it is not yet
' unfolded), all in cm; every other key is a user-defined property (True/False read as Boolean).
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq

Public Interface ApplicationAddInServer
    Sub Activate(AddInSiteObject As ApplicationAddInSite, FirstTime As Boolean)
    Sub Deactivate()
End Interface

Public Class ApplicationAddInSite
    Public Sub New(app As Application)
        Application = app
    End Sub
    Public ReadOnly Property Application As Application
End Class

Public Class Application
    Public Property ActiveDocument As Document
    Public ReadOnly Property Documents As New Documents(Me)
    Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
    Public ReadOnly Property CommandManager As New CommandManager
    Public ReadOnly Property AssetLibraries As New List(Of AssetLibrary)
End Class

Public Class NameValueMap
End Class

' Base of the ribbon's parts: Delete takes the element out of the collection that holds it.
Public Class UIElement
    Friend Parent As System.Collections.IList
    Public Property DisplayName As String
    Public Property InternalName As String
    Public Sub Delete()
        Parent.Remove(Me)
    End Sub
End Class

Public Class UIElements(Of T As {UIElement, New})
    Inherits List(Of T)
    Protected Function Hold(item As T) As T
        item.Parent = Me
        Add(item)
        Return item
    End Function
    Public Overloads Function Add(DisplayName As String, InternalName As String, ClientId As String) As T
        ' ClientId is ignored in this stub, whereas Inventor ties each ribbon element to the
        ' add-in that gives it.
        Return Hold(New T With {.DisplayName = DisplayName, .InternalName = InternalName})
    End Function
End Class

Public Class UserInterfaceManager
    Public ReadOnly Property UserInterfaceEvents As New UserInterfaceEvents
    Public ReadOnly Property Ribbons As New Dictionary(Of String, Ribbon) From {{"Assembly", New Ribbon}}

    ' Host side: the user resets the ribbon, which clears every tab, and add-ins are told.
    Public Sub ResetRibbonInterface()
        For Each ribbon In Ribbons.Values
            ribbon.RibbonTabs.Clear()
        Next
        UserInterfaceEvents.RaiseReset()
    End Sub
End Class

Public Class UserInterfaceEvents
    Public Event OnResetRibbonInterface(Context As NameValueMap)
    Friend Sub RaiseReset()
        RaiseEvent OnResetRibbonInterface(New NameValueMap)
    End Sub
End Class

Public Class Ribbon
    Public ReadOnly Property RibbonTabs As New UIElements(Of RibbonTab)
End Class

Public Class RibbonTab
    Inherits UIElement
    Public ReadOnly Property RibbonPanels As New UIElements(Of RibbonPanel)
End Class

Public Class RibbonPanel
    Inherits UIElement
    Public ReadOnly Property CommandControls As New CommandControls
End Class

Public Class CommandControls
    Inherits UIElements(Of CommandControl)
    ''' <summary>
    ''' UseLargeIcon is ignored in this stub, which draws no icons.
    ''' </summary>
    Public Function AddButton(ButtonDefinition As ButtonDefinition, Optional UseLargeIcon As Boolean = False) As CommandControl
        Return Hold(New CommandControl With {.ControlDefinition = ButtonDefinition})
    End Function
End Class

Public Class CommandControl
    Inherits UIElement
    Public Property ControlDefinition As ButtonDefinition
End Class

Public Class CommandManager
    Public ReadOnly Property ControlDefinitions As New ControlDefinitions
End Class

Public Enum CommandTypesEnum
    kQueryOnlyCmdType = 2
End Enum

Public Class ControlDefinitions
    Inherits UIElements(Of ButtonDefinition)
    Public Function AddButtonDefinition(DisplayName As String, InternalName As String, Classification As CommandTypesEnum, ClientId As String,
                                        Optional DescriptionText As String = "", Optional ToolTipText As String = "") As ButtonDefinition
        ' Classification, DescriptionText and ToolTipText are dropped in this stub, unlike
        ' Inventor, which keeps them on the definition and shows the texts in the button's
        ' tooltip.
        Return Add(DisplayName, InternalName, ClientId)
    End Function
End Class

Public Class ButtonDefinition
    Inherits UIElement
    Public Event OnExecute(Context As NameValueMap)

    ' Host side: the user clicks the button.
    Public Sub Execute()
        RaiseEvent OnExecute(New NameValueMap)
    End Sub
End Class

Public Class AssetLibrary
    Public ReadOnly Property MaterialAssets As New List(Of MaterialAsset)
End Class

Public Class MaterialAsset
    Public Property DisplayName As String
End Class

Public Enum DocumentTypeEnum
    kPartDocumentObject = 12290
    kAssemblyDocumentObject = 12291
End Enum

Public Class DocumentSubType
    Public Property DocumentSubTypeID As String = ""
End Class

Public Class [Property]
    Public Property DisplayName As String
    Public Property Value As Object
End Class

Public Class PropertySet
    Inherits List(Of [Property])
    ''' <summary>
    ''' This stub adds a second property of the same name beside the first, whereas Inventor raises
    ''' an error when the set already holds that name.
    ''' </summary>
    Public Overloads Function Add(PropValue As Object, Name As String) As [Property]
        Dim prop As New [Property] With {.DisplayName = Name, .Value = PropValue}
        Add(prop)
        Return prop
    End Function
    Default Public Overloads ReadOnly Property Item(Name As String) As [Property]
        Get
            Return First(Function(p) p.DisplayName = Name)
        End Get
    End Property
End Class

' Open documents, one per file however often it is placed.
Public Class Documents
    Private ReadOnly app As Application
    Private ReadOnly opened As New Dictionary(Of String, Document)
    Friend Sub New(app As Application)
        Me.app = app
    End Sub

    Public Function Open(FullFileName As String) As Document
        FullFileName = Path.GetFullPath(FullFileName)
        If opened.ContainsKey(FullFileName) Then Return opened(FullFileName)
        Dim doc As Document
        If FullFileName.EndsWith(".iam", StringComparison.OrdinalIgnoreCase) Then
            Dim assembly As New AssemblyDocument
            doc = assembly
            opened(FullFileName) = doc
            For Each line In File.ReadAllLines(FullFileName).Where(Function(l) l.Trim <> "")
                Dim child As Document = Open(Path.Combine(Path.GetDirectoryName(FullFileName), line.Trim))
                assembly.ComponentDefinition.Occurrences.Add(New ComponentOccurrence With {.Definition = child.Definition})
            Next
        Else
            doc = New PartDocument(File.ReadAllLines(FullFileName))
            opened(FullFileName) = doc
        End If
        doc.Application = app
        doc.FullFileName = FullFileName
        Return doc
    End Function
End Class

Public MustInherit Class Document
    Friend Application As Application
    Friend Definition As ComponentDefinition
    Public MustOverride ReadOnly Property DocumentType As DocumentTypeEnum
    Public ReadOnly Property DocumentSubType As New DocumentSubType
    ' Settable so that a host can stand for an assembly that was never saved.
    Public Property FullFileName As String = ""
    Public ReadOnly Property PropertySets As New Dictionary(Of String, PropertySet) From {{"User Defined Properties", New PropertySet}}

    Public Sub Activate()
        Application.ActiveDocument = Me
    End Sub
    ' Documents live in memory here: Save writes no file and Close keeps the document in its assembly.
    Public Sub Save()
    End Sub
    Public Sub Close(Optional SkipSave As Boolean = False)
    End Sub
End Class

Public Class AssemblyDocument
    Inherits Document
    Public Sub New()
        Definition = New AssemblyComponentDefinition With {.Document = Me}
    End Sub
    Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum = DocumentTypeEnum.kAssemblyDocumentObject
    Public ReadOnly Property ComponentDefinition As AssemblyComponentDefinition
        Get
            Return Definition
        End Get
    End Property
End Class

Public Class PartDocument
    Inherits Document
    Public Const SheetMetalSubTypeID = "{9C464203-9BAE-11D3-8BAD-0060B0CE6BB4}"

    Friend Sub New(lines As String())
        Dim keys = lines.Where(Function(l) l.Contains("=")).ToDictionary(Function(l) l.Split("="c)(0).Trim, Function(l) l.Substring(l.IndexOf("="c) + 1).Trim)
        Dim numbers = Function(key As String) keys(key).Split(","c, "x"c).Select(Function(n) Double.Parse(n, Globalization.CultureInfo.InvariantCulture)).ToArray
        If keys.ContainsKey("Thickness") Then
            DocumentSubType.DocumentSubTypeID = SheetMetalSubTypeID
            Dim flat = numbers("FlatSize")
            Dim sheetMetal As New SheetMetalComponentDefinition With {.Thickness = New Parameter With {.Value = numbers("Thickness")(0)},
                .FlatSize = New FlatPattern With {.Length = flat(0), .Width = flat(1)}}
            If Not keys.ContainsKey("FlatPattern") OrElse CBool(keys("FlatPattern")) Then sheetMetal.Unfold()
            Definition = sheetMetal
        Else
            Dim box = numbers("RangeBox")
            Definition = New PartComponentDefinition With {.RangeBox = New Box With {
                .MinPoint = New Point With {.X = box(0), .Y = box(1), .Z = box(2)}, .MaxPoint = New Point With {.X = box(3), .Y = box(4), .Z = box(5)}}}
        End If
        Definition.Document = Me
        ActiveMaterial = New MaterialAsset With {.DisplayName = keys("Material")}
        For Each key In keys.Keys.Except({"Material", "RangeBox", "Thickness", "FlatSize", "FlatPattern"})
            Dim flag As Boolean
            PropertySets("User Defined Properties").Add(If(Boolean.TryParse(keys(key), flag), flag, CObj(keys(key))), key)
        Next
    End Sub

    Public Overrides ReadOnly Property DocumentType As DocumentTypeEnum = DocumentTypeEnum.kPartDocumentObject
    Public Property ActiveMaterial As MaterialAsset
    Public ReadOnly Property ComponentDefinition As PartComponentDefinition
        Get
            Return Definition
        End Get
    End Property
End Class

Public Class ComponentDefinition
    Public Property Document As Document
End Class

Public Class AssemblyComponentDefinition
    Inherits ComponentDefinition
    Public ReadOnly Property Occurrences As New List(Of ComponentOccurrence)
End Class

Public Class ComponentOccurrence
    Public Property Definition As ComponentDefinition
End Class

Public Class PartComponentDefinition
    Inherits ComponentDefinition
    Public Property RangeBox As Box
End Class

Public Class SheetMetalComponentDefinition
    Inherits PartComponentDefinition
    Friend FlatSize As FlatPattern
    Public Property Thickness As Parameter
    Public Property FlatPattern As FlatPattern

    ' Makes the flat pattern; as in Inventor, its part becomes the active document while it is edited.
    Public Sub Unfold()
        FlatPattern = FlatSize
        If Document IsNot Nothing Then Document.Activate()
    End Sub
End Class

Public Class FlatPattern
    Public Property Length As Double
    Public Property Width As Double
    ''' <summary>
    ''' Does nothing in this stub, whereas Inventor leaves the flat pattern's edit mode here.
    ''' </summary>
    Public Sub ExitEdit()
    End Sub
End Class

Public Class Parameter
    Public Property Value As Double
End Class

Public Class Box
    Public Property MinPoint As Point
    Public Property MaxPoint As Point
End Class

Public Class Point
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double
End Class
