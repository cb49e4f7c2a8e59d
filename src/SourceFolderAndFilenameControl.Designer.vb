Imports Laserfiche.Custom.Activities.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SourceFolderAndFilenameControl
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
        Me.SourceFolderAndFilenameTextbox = New TextboxEditControl()
        Me.SuspendLayout()
        '
        'SourceFolderAndFilenameTextbox
        '
        Me.SourceFolderAndFilenameTextbox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceFolderAndFilenameTextbox.BackColor = System.Drawing.Color.Transparent
        Me.SourceFolderAndFilenameTextbox.Context = Nothing
        Me.SourceFolderAndFilenameTextbox.IsValid = True
        Me.SourceFolderAndFilenameTextbox.Location = New System.Drawing.Point(0, 0)
        Me.SourceFolderAndFilenameTextbox.Margin = New System.Windows.Forms.Padding(0)
        Me.SourceFolderAndFilenameTextbox.MaxLength = 32767
        Me.SourceFolderAndFilenameTextbox.Name = "SourceFolderAndFilenameTextbox"
        Me.SourceFolderAndFilenameTextbox.Provider = Nothing
        Me.SourceFolderAndFilenameTextbox.ReadOnly = False
        Me.SourceFolderAndFilenameTextbox.RightToLeftLayout = False
        Me.SourceFolderAndFilenameTextbox.ShowTokenButton = False
        Me.SourceFolderAndFilenameTextbox.Size = New System.Drawing.Size(147, 22)
        Me.SourceFolderAndFilenameTextbox.SupportsGoToDefinition = False
        Me.SourceFolderAndFilenameTextbox.TabIndex = 0
        Me.SourceFolderAndFilenameTextbox.Theme = Nothing
        Me.SourceFolderAndFilenameTextbox.TypeConverter = Nothing
        Me.SourceFolderAndFilenameTextbox.UITypeEditor = Nothing
        Me.SourceFolderAndFilenameTextbox.ValidationMessage = Nothing
        Me.SourceFolderAndFilenameTextbox.Value = Nothing
        '
        'SourceFolderAndFilenameControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SourceFolderAndFilenameTextbox)
        Me.Name = "SourceFolderAndFilenameControl"
        Me.Size = New System.Drawing.Size(150, 21)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SourceFolderAndFilenameTextbox As TextboxEditControl

End Class
