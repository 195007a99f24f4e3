''' <summary>
''' materials must be set before the form is shown. After it closes, addMaterial is empty unless Add
''' was clicked.
''' </summary>
Public Class AddMaterialForm
    Public materials As List(Of String)
    Public addMaterial As String = ""
    Public thkness As String = ""
    Public sheetSize As String = ""

    Private Sub AddMaterialForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' fills the material list with the materials handed in
        Me.MaterialComboBox.Items.AddRange(materials.ToArray)
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        ' passes the chosen material, thickness and sheet size back to the material manager
        addMaterial = Me.MaterialComboBox.Text
        thkness = Me.ThicknessTextBox.Text
        sheetSize = Me.SheetSizeTextBox.Text
        Me.Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelAddButton.Click
        Me.Close()
    End Sub
End Class
