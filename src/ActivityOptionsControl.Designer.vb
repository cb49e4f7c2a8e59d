Imports Laserfiche.Custom.Activities.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityOptionsControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.CreateCheckBox = New System.Windows.Forms.CheckBox()
        Me.TargetLabel = New System.Windows.Forms.Label()
        Me.MoveRadioButton = New System.Windows.Forms.RadioButton()
        Me.CopyRadioButton = New System.Windows.Forms.RadioButton()
        Me.RenameRadioButton = New System.Windows.Forms.RadioButton()
        Me.DeleteRadioButton = New System.Windows.Forms.RadioButton()
        Me.TargetFolderTextbox = New TextboxEditControl()
        Me.SuspendLayout()
        '
        'CreateCheckBox
        '
        Me.CreateCheckBox.AutoSize = True
        Me.CreateCheckBox.Location = New System.Drawing.Point(3, 140)
        Me.CreateCheckBox.Name = "CreateCheckBox"
        Me.CreateCheckBox.Size = New System.Drawing.Size(142, 17)
        Me.CreateCheckBox.TabIndex = 11
        Me.CreateCheckBox.Text = "Create folder if not found"
        Me.CreateCheckBox.UseVisualStyleBackColor = True
        '
        'TargetLabel
        '
        Me.TargetLabel.AutoSize = True
        Me.TargetLabel.Location = New System.Drawing.Point(0, 98)
        Me.TargetLabel.Name = "TargetLabel"
        Me.TargetLabel.Size = New System.Drawing.Size(92, 13)
        Me.TargetLabel.TabIndex = 31
        Me.TargetLabel.Text = "Destination folder:"
        Me.TargetLabel.Visible = False
        '
        'MoveRadioButton
        '
        Me.MoveRadioButton.AutoSize = True
        Me.MoveRadioButton.Location = New System.Drawing.Point(0, 69)
        Me.MoveRadioButton.Name = "MoveRadioButton"
        Me.MoveRadioButton.Size = New System.Drawing.Size(68, 17)
        Me.MoveRadioButton.TabIndex = 7
        Me.MoveRadioButton.Text = "Move file"
        Me.MoveRadioButton.UseVisualStyleBackColor = True
        '
        'CopyRadioButton
        '
        Me.CopyRadioButton.AutoSize = True
        Me.CopyRadioButton.Location = New System.Drawing.Point(0, 46)
        Me.CopyRadioButton.Name = "CopyRadioButton"
        Me.CopyRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.CopyRadioButton.TabIndex = 5
        Me.CopyRadioButton.Text = "Copy file"
        Me.CopyRadioButton.UseVisualStyleBackColor = True
        '
        'RenameRadioButton
        '
        Me.RenameRadioButton.AutoSize = True
        Me.RenameRadioButton.Location = New System.Drawing.Point(0, 23)
        Me.RenameRadioButton.Name = "RenameRadioButton"
        Me.RenameRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.RenameRadioButton.TabIndex = 3
        Me.RenameRadioButton.Text = "Rename file"
        Me.RenameRadioButton.UseVisualStyleBackColor = True
        '
        'DeleteRadioButton
        '
        Me.DeleteRadioButton.AutoSize = True
        Me.DeleteRadioButton.Checked = True
        Me.DeleteRadioButton.Location = New System.Drawing.Point(0, 0)
        Me.DeleteRadioButton.Name = "DeleteRadioButton"
        Me.DeleteRadioButton.Size = New System.Drawing.Size(72, 17)
        Me.DeleteRadioButton.TabIndex = 1
        Me.DeleteRadioButton.TabStop = True
        Me.DeleteRadioButton.Text = "Delete file"
        Me.DeleteRadioButton.UseVisualStyleBackColor = True
        '
        'TargetFolderTextbox
        '
        Me.TargetFolderTextbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TargetFolderTextbox.BackColor = System.Drawing.Color.Transparent
        Me.TargetFolderTextbox.Context = Nothing
        Me.TargetFolderTextbox.IsValid = True
        Me.TargetFolderTextbox.Location = New System.Drawing.Point(3, 114)
        Me.TargetFolderTextbox.Margin = New System.Windows.Forms.Padding(0)
        Me.TargetFolderTextbox.MaxLength = 32767
        Me.TargetFolderTextbox.Name = "TargetFolderTextbox"
        Me.TargetFolderTextbox.Provider = Nothing
        Me.TargetFolderTextbox.ReadOnly = False
        Me.TargetFolderTextbox.RightToLeftLayout = False
        Me.TargetFolderTextbox.ShowTokenButton = False
        Me.TargetFolderTextbox.Size = New System.Drawing.Size(168, 20)
        Me.TargetFolderTextbox.SupportsGoToDefinition = False
        Me.TargetFolderTextbox.TabIndex = 33
        Me.TargetFolderTextbox.Theme = Nothing
        Me.TargetFolderTextbox.TypeConverter = Nothing
        Me.TargetFolderTextbox.UITypeEditor = Nothing
        Me.TargetFolderTextbox.ValidationMessage = Nothing
        Me.TargetFolderTextbox.Value = Nothing
        '
        'ActivityOptionsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TargetFolderTextbox)
        Me.Controls.Add(Me.CreateCheckBox)
        Me.Controls.Add(Me.TargetLabel)
        Me.Controls.Add(Me.MoveRadioButton)
        Me.Controls.Add(Me.CopyRadioButton)
        Me.Controls.Add(Me.RenameRadioButton)
        Me.Controls.Add(Me.DeleteRadioButton)
        Me.Name = "ActivityOptionsControl"
        Me.Size = New System.Drawing.Size(150, 84)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CreateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TargetLabel As System.Windows.Forms.Label
    Friend WithEvents MoveRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CopyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents RenameRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents TargetFolderTextbox As TextboxEditControl

End Class
