Imports Tests.Host

Public Class MaterialManagerTests
    ''' <summary>
    ''' Brass is only the part's material and is not in the host's asset library, which offers only
    ''' Copper.
    ''' </summary>
    Private ReadOnly host As New Host("top.iam|part.ipt", "part.ipt|Material=Brass|RangeBox=0,0,0,1,2,3|Calculate_Material=True")

    Sub New()
        ' Written after the Host constructor points MaterialsLocation at the folder; each line is
        ' material|thickness|sheet size.
        host.Write("Galvarix Materials.txt", "Steel|3|2500x1250", "Aluminium|2|2000x1000")
    End Sub

    Private Function Lines() As String()
        Return IO.File.ReadAllLines(Path.Combine(host.Folder, "Galvarix Materials.txt"))
    End Function

    ' Acts on the open Material Manager, then closes it.
    Private Shared Function Manager(act As Action(Of Form, ListBox)) As Action(Of Form)
        Return Sub(f)
                   ' Controls(name) looks only at the form's direct children, so the list box must
                   ' sit directly on the form.
                   act(f, f.Controls("MaterialsListBox"))
                   ' Closing ends the manager's modal loop, which lets Click return.
                   f.Close()
               End Sub
    End Function

    <Fact>
    Sub ListsTheFileAndReloadsFromAChosenFolder()
        Dim items As String() = Nothing
        host.Click("Manage Materials", Manager(Sub(f, list) items = list.Items.Cast(Of String).ToArray))
        Assert.Equal({"Steel|3|2500x1250", "Aluminium|2|2000x1000"}, items)

        Dim other = Directory.CreateDirectory(Path.Combine(host.Folder, "other")).FullName
        IO.File.WriteAllLines(Path.Combine(other, "Galvarix Materials.txt"), {"Copper|1|1000x500"})
        ' The answers go in dialog order: "..." opens the folder browser, ChooseFolder answers it,
        ' then the reloaded manager is read.
        host.Click("Manage Materials", Press("..."), ChooseFolder(other), Manager(Sub(f, list) items = list.Items.Cast(Of String).ToArray))
        Assert.Equal({"Copper|1|1000x500"}, items)
        ' Reload rereads the stored settings, so the check proves the chosen folder was saved, not
        ' only set in memory.
        Settings.Reload()
        Assert.Equal(other, Settings("MaterialsLocation"))
    End Sub

    <Fact>
    Sub DeleteRemovesTheSelectedLineAfterYes()
        Dim select0 = Manager(Sub(f, list)
                                  list.SelectedIndex = 0
                                  Press("Delete")(f)
                              End Sub)
        ' Pressing Delete inside the manager opens a Yes/No box, which the timer answers from
        ' within that box's own loop before the manager is closed.
        host.Click("Manage Materials", select0, Press("No"))
        Assert.Equal(2, Lines.Length)
        host.Click("Manage Materials", select0, Press("Yes"), Press("OK"))
        Assert.Equal({"Aluminium|2|2000x1000"}, Lines)
    End Sub

    ' The Add dialog: picks the material and types the thickness and sheet size.
    Private Shared Function AddMaterial(material As String, thickness As String, sheetSize As String, Optional offered As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(f)
                   Dim list As ComboBox = f.Controls("MaterialComboBox")
                   ' Collects the offered materials only when a list is passed.
                   offered?.AddRange(list.Items.Cast(Of String))
                   list.SelectedItem = material
                   f.Controls("ThicknessTextBox").Text = thickness
                   f.Controls("SheetSizeTextBox").Text = sheetSize
                   Press("Add")(f)
               End Sub
    End Function

    <Fact>
    Sub AddWritesTheMaterialAndReplacesOnlyAfterYes()
        Dim offered As New List(Of String)
        Dim items As String() = Nothing
        ' The manager is met a second time after the OK box closes, because the timer only skips
        ' the form it saw last, so the Manager answer reads it once the new line is in.
        host.Click("Manage Materials", Press("Add"), AddMaterial("Brass", "1.5", "1200 x 600", offered), Press("OK"),
                   Manager(Sub(f, list) items = list.Items.Cast(Of String).ToArray))
        ' the asset library's materials and the active document's, sorted
        Assert.Equal({"Brass", "Copper"}, offered)
        ' The spaces typed in "1200 x 600" are not kept in the stored sheet size.
        Assert.Equal("Brass|1.5|1200x600", items.Last)
        Assert.Equal(items, Lines)

        ' A second Brass 1.5 with another sheet size asks whether to replace it; No keeps the old
        ' line, and the last answer closes the manager that comes back.
        host.Click("Manage Materials", Press("Add"), AddMaterial("Brass", "1.5", "1000x500"), Press("No"), Sub(f) f.Close())
        Assert.Equal("Brass|1.5|1200x600", Lines.Last)
        host.Click("Manage Materials", Press("Add"), AddMaterial("Brass", "1.5", "1000x500"), Press("Yes"), Press("OK"), Sub(f) f.Close())
        ' Yes replaces the line in place, so only one Brass 1.5 remains.
        Assert.Equal({"Steel|3|2500x1250", "Aluminium|2|2000x1000", "Brass|1.5|1000x500"}, Lines)

        ' Cancel closes the Add dialog with nothing written.
        host.Click("Manage Materials", Press("Add"), Press("Cancel"), Sub(f) f.Close())
        Assert.Equal(3, Lines.Length)
    End Sub
End Class
