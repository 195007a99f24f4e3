Imports Tests.Host

Public Class SheetCalculatorTests
    ' Steel: a sheet-metal part with no flat pattern yet, placed twice (once in the sub-assembly), and
    ' one with a flat pattern; aluminium: a standard part; a steel part that is not calculated.
    Private ReadOnly host As New Host("top.iam|sub.iam|bent.ipt|plate.ipt|skip.ipt", "sub.iam|bent.ipt|flat.ipt",
        "bent.ipt|Material=Steel|Thickness=0.3|FlatSize=30x40|FlatPattern=False|Calculate_Material=True",
        "flat.ipt|Material=Steel|Thickness=0.3|FlatSize=20x45|Calculate_Material=True",
        "plate.ipt|Material=Aluminium|RangeBox=1,1,1,1.2,61,31|Calculate_Material=True",
        "skip.ipt|Material=Steel|RangeBox=0,0,0,500,500,500|Calculate_Material=False")
    Private ReadOnly csv As String = Path.Combine(host.Folder, "out.csv")

    ' Runs the calculator for an assembly qty of 2, saving to out.csv.
    Private Function Calculate() As List(Of String)
        Return host.Click("Sheet Calculator", Type("2"), SaveAs(csv), Press("OK"))
    End Function

    <Fact>
    Sub WritesSheetsAndCutListsPerMaterialAndThickness()
        host.Write("Galvarix Materials.txt", "Steel|3|1000x500", "Aluminium|2|2000x1000")
        ' the written file cannot be opened under Mono: that is the last box
        Assert.Equal("Error - Access denied", Calculate().Last)
        ' Steel 3: 2 x 450x200 and 4 x 400x300 on 1000x500 sheets. Sheet 1: a row of the two 450s
        ' (100 left), then a row of two 400s in the 300 of width left; the fifth piece needs sheet 2.
        Assert.Equal({Path.Combine(host.Folder, "top.iam"), "Qty,2",
                      "", "", "Material: Aluminium", "Thickness: 2", "Sheet Size: 2000x1000", "Total Sheets Required = 1",
                      "", "Sheet 1", "Cut Size,Qty", "600 x 300,2",
                      "", "", "Material: Steel", "Thickness: 3", "Sheet Size: 1000x500", "Total Sheets Required = 2",
                      "", "Sheet 1", "Cut Size,Qty", "450 x 200,2", "400 x 300,2",
                      "", "Sheet 2", "Cut Size,Qty", "400 x 300,2"}, IO.File.ReadAllLines(csv))
    End Sub

    <Fact>
    Sub ErrorPaths()
        ' no materials file
        Assert.Equal("Error - Material file location has not been set, please run the Select Material File Location Action", host.Click("Sheet Calculator", Press("OK")).Single)

        ' a group without a sheet size is listed and nothing is asked or written
        host.Write("Galvarix Materials.txt", "Steel|3|1000x500")
        Assert.EndsWith(vbCrLf & "2 thk Aluminium", host.Click("Sheet Calculator", Press("OK")).Single)

        ' a piece bigger than its sheet gives the ERROR lines instead of a cut list
        host.Write("Galvarix Materials.txt", "Steel|3|420x250", "Aluminium|2|2000x1000")
        Calculate()
        Assert.Equal({"Sheet Size: 420x250", "ERROR - Sheet length is too small to fit the biggest component",
                      "ERROR - Sheet width is too small to fit the biggest component"}, IO.File.ReadAllLines(csv).Skip(16))

        ' an unsaved assembly, and a cancelled qty
        host.App.ActiveDocument.FullFileName = ""
        Assert.Equal("Error - Please save the assembly before running this action", host.Click("Sheet Calculator", Press("OK")).Single)
        host.App.ActiveDocument.FullFileName = Path.Combine(host.Folder, "top.iam")
        IO.File.Delete(csv)
        host.Click("Sheet Calculator", Press("Cancel"))
        Assert.False(IO.File.Exists(csv))
    End Sub
End Class
