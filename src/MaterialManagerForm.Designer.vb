<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaterialManagerForm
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
        Me.MaterialsListBox = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MaterialFileTextBox = New System.Windows.Forms.TextBox()
        Me.MaterialFileButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'MaterialsListBox
        '
        Me.MaterialsListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaterialsListBox.FormattingEnabled = True
        Me.MaterialsListBox.ItemHeight = 16
        Me.MaterialsListBox.Location = New System.Drawing.Point(13, 93)
        Me.MaterialsListBox.Name = "MaterialsListBox"
        Me.MaterialsListBox.Size = New System.Drawing.Size(278, 276)
        Me.MaterialsListBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Material File Location"
        '
        'MaterialFileTextBox
        '
        Me.MaterialFileTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaterialFileTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "MaterialsLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.MaterialFileTextBox.Location = New System.Drawing.Point(13, 34)
        Me.MaterialFileTextBox.Name = "MaterialFileTextBox"
        Me.MaterialFileTextBox.Size = New System.Drawing.Size(346, 22)
        Me.MaterialFileTextBox.TabIndex = 2
        Me.MaterialFileTextBox.Text = My.MySettings.Default.MaterialsLocation
        '
        'MaterialFileButton
        '
        Me.MaterialFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MaterialFileButton.Location = New System.Drawing.Point(365, 34)
        Me.MaterialFileButton.Name = "MaterialFileButton"
        Me.MaterialFileButton.Size = New System.Drawing.Size(42, 23)
        Me.MaterialFileButton.TabIndex = 3
        Me.MaterialFileButton.Text = "..."
        Me.MaterialFileButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.Location = New System.Drawing.Point(319, 176)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(79, 32)
        Me.AddButton.TabIndex = 4
        Me.AddButton.Text = "Add"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        Me.DeleteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteButton.Location = New System.Drawing.Point(319, 226)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(79, 32)
        Me.DeleteButton.TabIndex = 5
        Me.DeleteButton.Text = "Delete"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(214, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Material|Thickness|LengthxWidth"
        '
        'MaterialManagerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 378)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.MaterialFileButton)
        Me.Controls.Add(Me.MaterialFileTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MaterialsListBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "MaterialManagerForm"
        Me.Text = "Material Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MaterialsListBox As ListBox
    Friend WithEvents Label1 As Label
    Friend WithEvents MaterialFileTextBox As TextBox
    Friend WithEvents MaterialFileButton As Button
    Friend WithEvents AddButton As Button
    Friend WithEvents DeleteButton As Button
    Friend WithEvents Label2 As Label
End Class
