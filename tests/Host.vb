Imports Inventor
Imports SheetCalculator
Imports SheetCalculator.Sheet_Calculator

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The add-in loaded as the host loads it, on files written to a folder of the test's own, and the
' modal dialogs its buttons open answered by a timer that ticks inside their loops.
Public Class Host
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N"))
    Public ReadOnly App As New Inventor.Application
    Public ReadOnly Server As New StandardAddInServer

    ' files: name, then its lines, separated by "|"; the first file is the active document
    Public Sub New(ParamArray files As String())
        Directory.CreateDirectory(Folder)
        For Each file In files
            Write(file.Split("|"c)(0), file.Split("|"c).Skip(1).ToArray)
        Next
        App.AssetLibraries.Add(New AssetLibrary)
        App.AssetLibraries(0).MaterialAssets.Add(New MaterialAsset With {.DisplayName = "Copper"})
        App.Documents.Open(Path.Combine(Folder, files(0).Split("|"c)(0))).Activate()
        Server.Activate(New ApplicationAddInSite(App), True)
        Settings("MaterialsLocation") = Folder
    End Sub

    Public Sub Write(name As String, ParamArray lines As String())
        IO.File.WriteAllLines(Path.Combine(Folder, name), lines)
    End Sub

    ' My.Settings of the add-in, which is Friend to it
    Public Shared ReadOnly Settings As Configuration.ApplicationSettingsBase = GetType(MaterialSettings).Assembly.GetType("SheetCalculator.My.MySettings").GetProperty("Default").GetValue(Nothing)

    Public ReadOnly Property Tabs As UIElements(Of RibbonTab)
        Get
            Return App.UserInterfaceManager.Ribbons("Assembly").RibbonTabs
        End Get
    End Property

    ' Clicks the ribbon button named; each dialog that comes on top meanwhile gets the next answer.
    ' Returns the text of every dialog met; one with no answer left is closed and fails the test.
    Public Function Click(button As String, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim definition = Tabs.Single.RibbonPanels.Single.CommandControls.Single(Function(c) c.ControlDefinition.DisplayName = button).ControlDefinition
        Return Answer(AddressOf definition.Execute, answers)
    End Function

    Public Shared Function Answer(act As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim seen As New List(Of String)
        Dim last As Form = Nothing
        Dim unanswered As String = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim top = System.Windows.Forms.Application.OpenForms.Cast(Of Form).LastOrDefault
                                       If top Is Nothing OrElse top Is last OrElse Not top.Visible Then Return
                                       last = top
                                       Dim message = top.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       seen.Add(If(message Is Nothing, top.Text, message.GetValue(top)))
                                       If pending.Count = 0 Then
                                           unanswered = seen.Last
                                           top.Close()
                                       Else
                                           Dim reply = pending.Dequeue
                                           top.BeginInvoke(Sub() reply(top))
                                       End If
                                   End Sub
            timer.Start()
            act()
        End Using
        Assert.Null(unanswered)
        Assert.Empty(pending)
        Return seen
    End Function

    Public Shared Function Find(Of T As Control)(parent As Control) As IEnumerable(Of T)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) Find(Of Control)(c).Prepend(c)).OfType(Of T)
    End Function

    Public Shared Function Press(text As String) As Action(Of Form)
        Return Sub(f) Find(Of Button)(f).First(Function(b) b.Text = text).PerformClick()
    End Function

    ' The InputBox: types the text and accepts it.
    Public Shared Function Type(text As String) As Action(Of Form)
        Return Sub(f)
                   Find(Of TextBox)(f).Single.Text = text
                   f.AcceptButton.PerformClick()
               End Sub
    End Function

    ' The SaveFileDialog: its empty ComboBox takes the file's full path.
    Public Shared Function SaveAs(file As String) As Action(Of Form)
        Return Sub(f)
                   Find(Of ComboBox)(f).First(Function(c) c.Text = "").Text = file
                   Press("Save")(f)
               End Sub
    End Function

    ' The FolderBrowserDialog: opens the tree down to the folder, selects it and presses OK.
    Public Shared Function ChooseFolder(folder As String) As Action(Of Form)
        Return Sub(f)
                   Dim tree = Find(Of TreeView)(f).Single
                   Dim node = tree.Nodes(0)
                   node.Expand()
                   node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Tag.ToString = "MyComputer://")
                   Do
                       node.Expand()
                       node = node.Nodes.Cast(Of TreeNode).First(Function(n) folder = n.Tag.ToString OrElse folder.StartsWith(n.Tag.ToString.TrimEnd("/"c) & "/"))
                   Loop Until node.Tag.ToString = folder
                   tree.SelectedNode = node
                   Press("OK")(f)
               End Sub
    End Function
End Class
