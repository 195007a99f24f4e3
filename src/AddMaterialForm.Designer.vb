<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddMaterialForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MaterialLabel = New System.Windows.Forms.Label()
        Me.MaterialComboBox = New System.Windows.Forms.ComboBox()
        Me.ThicknessLabel = New System.Windows.Forms.Label()
        Me.ThicknessTextBox = New System.Windows.Forms.TextBox()
        Me.SheetSizeLabel = New System.Windows.Forms.Label()
        Me.SheetSizeTextBox = New System.Windows.Forms.TextBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.CancelAddButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'MaterialLabel
        '
        Me.MaterialLabel.AutoSize = True
        Me.MaterialLabel.Location = New System.Drawing.Point(13, 13)
        Me.MaterialLabel.Name = "MaterialLabel"
        Me.MaterialLabel.Text = "Material"
        '
        'MaterialComboBox
        '
        Me.MaterialComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MaterialComboBox.Location = New System.Drawing.Point(13, 34)
        Me.MaterialComboBox.Name = "MaterialComboBox"
        Me.MaterialComboBox.Size = New System.Drawing.Size(300, 24)
        Me.MaterialComboBox.TabIndex = 0
        '
        'ThicknessLabel
        '
        Me.ThicknessLabel.AutoSize = True
        Me.ThicknessLabel.Location = New System.Drawing.Point(13, 70)
        Me.ThicknessLabel.Name = "ThicknessLabel"
        Me.ThicknessLabel.Text = "Thickness"
        '
        'ThicknessTextBox
        '
        Me.ThicknessTextBox.Location = New System.Drawing.Point(13, 91)
        Me.ThicknessTextBox.Name = "ThicknessTextBox"
        Me.ThicknessTextBox.Size = New System.Drawing.Size(300, 22)
        Me.ThicknessTextBox.TabIndex = 1
        '
        'SheetSizeLabel
        '
        Me.SheetSizeLabel.AutoSize = True
        Me.SheetSizeLabel.Location = New System.Drawing.Point(13, 127)
        Me.SheetSizeLabel.Name = "SheetSizeLabel"
        Me.SheetSizeLabel.Text = "Sheet Size (LengthxWidth)"
        '
        'SheetSizeTextBox
        '
        Me.SheetSizeTextBox.Location = New System.Drawing.Point(13, 148)
        Me.SheetSizeTextBox.Name = "SheetSizeTextBox"
        Me.SheetSizeTextBox.Size = New System.Drawing.Size(300, 22)
        Me.SheetSizeTextBox.TabIndex = 2
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(153, 190)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 32)
        Me.AddButton.TabIndex = 3
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'CancelAddButton
        '
        Me.CancelAddButton.Location = New System.Drawing.Point(238, 190)
        Me.CancelAddButton.Name = "CancelAddButton"
        Me.CancelAddButton.Size = New System.Drawing.Size(75, 32)
        Me.CancelAddButton.TabIndex = 4
        Me.CancelAddButton.Text = "Cancel"
        Me.CancelAddButton.UseVisualStyleBackColor = True
        '
        'AddMaterialForm
        '
        Me.AcceptButton = Me.AddButton
        Me.CancelButton = Me.CancelAddButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 236)
        Me.Controls.Add(Me.MaterialLabel)
        Me.Controls.Add(Me.MaterialComboBox)
        Me.Controls.Add(Me.ThicknessLabel)
        Me.Controls.Add(Me.ThicknessTextBox)
        Me.Controls.Add(Me.SheetSizeLabel)
        Me.Controls.Add(Me.SheetSizeTextBox)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.CancelAddButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AddMaterialForm"
        Me.Text = "Add Material"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MaterialLabel As Label
    Friend WithEvents MaterialComboBox As ComboBox
    Friend WithEvents ThicknessLabel As Label
    Friend WithEvents ThicknessTextBox As TextBox
    Friend WithEvents SheetSizeLabel As Label
    Friend WithEvents SheetSizeTextBox As TextBox
    Friend WithEvents AddButton As Button
    Friend WithEvents CancelAddButton As Button
End Class
