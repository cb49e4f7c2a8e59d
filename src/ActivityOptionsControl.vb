' Edits an ActivityOptions value: radio buttons choose the file mode, a checkbox sets
' CreateFolder, and a token-enabled textbox holds the target. Load copies Value into the controls
' with _allowEdit off, so the change events it fires don't write back. User edits then call Save,
' which builds a fresh ActivityOptions and assigns Value only when it differs. That assignment
' reaches OnValueChanged, which reloads the controls. Changing the mode also relabels the target
' field and resizes the panel.
Imports Laserfiche.ComponentModel
Imports Laserfiche.Workflow.ComponentModel

Public Class ActivityOptionsControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase
    ''' <summary>
    ''' False while Load writes the controls, so the Checked and Value events it causes skip Save
    ''' and cannot replace Value with a half-loaded copy.
    ''' </summary>
    Private _allowEdit As Boolean = False



    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change is pushed to the child controls, so setting the same value twice
            ' does no work.
            If MyBase.ReadOnly <> value Then
                MyBase.ReadOnly = value

                TargetFolderTextbox.ReadOnly = Me.ReadOnly

                CreateCheckBox.Enabled = Not Me.ReadOnly
                DeleteRadioButton.Enabled = Not Me.ReadOnly
                RenameRadioButton.Enabled = Not Me.ReadOnly
                CopyRadioButton.Enabled = Not Me.ReadOnly
                MoveRadioButton.Enabled = Not Me.ReadOnly

            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads Value into the controls; callers need Value to already hold an ActivityOptions.
    ''' </summary>
    Public Sub Load()
        _allowEdit = False

        ' The Finally block always resumes layout and re-enables edits, even if one of the
        ' assignments throws.
        SuspendLayout()

        Try
            Dim options As ActivityOptions = TryCast(Value, ActivityOptions)
            ' Setting Checked raises RadioButton_CheckedChanged, which still relabels and resizes
            ' the panel but skips Save because _allowEdit is false.
            DeleteRadioButton.Checked = (options.Mode = ActivityOptions.FileOption.Delete)
            RenameRadioButton.Checked = (options.Mode = ActivityOptions.FileOption.Rename)
            CopyRadioButton.Checked = (options.Mode = ActivityOptions.FileOption.Copy)
            MoveRadioButton.Checked = (options.Mode = ActivityOptions.FileOption.Move)
            CreateCheckBox.Checked = options.CreateFolder
            TargetFolderTextbox.Value = options.Target
            TargetFolderTextbox.ShowTokenButton = True
        Finally
            ResumeLayout()
            _allowEdit = True

        End Try
    End Sub


    Public Overrides Sub RefreshContext()
        MyBase.RefreshContext()

        ' The textbox gets the context only when the instance is an IActivityProxyEx; otherwise it
        ' keeps whatever context it had before.
        If Not Me.Context Is Nothing AndAlso TypeOf (Me.Context.Instance) Is Laserfiche.Workflow.ComponentModel.IActivityProxyEx Then
            TargetFolderTextbox.Context = Context
        End If
    End Sub


    ''' <summary>
    ''' Builds the options from the controls as they are now, not by patching the old object.
    ''' </summary>
    Public Overrides Sub Save()
        Dim oldOptions As ActivityOptions = TryCast(Value, ActivityOptions)
        Dim newOptions As New ActivityOptions()

        ' If no radio button is checked, Mode keeps ActivityOptions' default.
        If DeleteRadioButton.Checked Then
            newOptions.Mode = ActivityOptions.FileOption.Delete
        ElseIf RenameRadioButton.Checked Then
            newOptions.Mode = ActivityOptions.FileOption.Rename
        ElseIf MoveRadioButton.Checked Then
            newOptions.Mode = ActivityOptions.FileOption.Move
        ElseIf CopyRadioButton.Checked Then
            newOptions.Mode = ActivityOptions.FileOption.Copy
        End If

        newOptions.Target = CType(TargetFolderTextbox.Value, String)
        newOptions.CreateFolder = CreateCheckBox.Checked

        ' Assigning Value goes through OnValueChanged and Load, which rewrites every control, so
        ' an unchanged value is left alone.
        If Not oldOptions.Equals(newOptions) Then
            Value = newOptions
        End If
    End Sub

    Protected Overrides Sub OnContextChanged()
        MyBase.OnContextChanged()
        RefreshContext()
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs)
        ' Controls are refreshed before the base class raises the change, so listeners see the
        ' form matching the new value.
        Load()
        MyBase.OnValueChanged(e)
    End Sub

#Region "Events"

    Private Sub CreateCheckBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateCheckBox.Click
        If _allowEdit Then
            Save()
        End If
    End Sub

    ''' <summary>
    ''' Heights for each mode: Delete hides the target fields, Rename adds the target field, and
    ''' Copy or Move also shows the create checkbox.
    ''' </summary>
    Private Enum PanelHeight
        DeleteFile = 84
        RenameFile = 136
        CopyMoveFile = 156
    End Enum

    Private Sub RadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveRadioButton.CheckedChanged, RenameRadioButton.CheckedChanged, DeleteRadioButton.CheckedChanged, CopyRadioButton.CheckedChanged
        ' Switching buttons raises this event for both the button that clears and the one that
        ' becomes checked; only the checked one changes the layout.
        If sender.checked Then
            If DeleteRadioButton.Checked Then
                TargetLabel.Text = ""
                TargetLabel.Visible = False

                TargetFolderTextbox.Visible = False
                CreateCheckBox.Visible = False
                Me.Height = PanelHeight.DeleteFile
            ElseIf RenameRadioButton.Checked Then
                TargetLabel.Text = "New File Name:"
                TargetLabel.Visible = True

                TargetFolderTextbox.Visible = True
                CreateCheckBox.Visible = False
                Me.Height = PanelHeight.RenameFile
            Else
                ' Copy and Move share this branch because both take a destination folder and may
                ' create it.
                TargetLabel.Text = "Destination Folder:"
                TargetLabel.Visible = True

                TargetFolderTextbox.Visible = True
                CreateCheckBox.Visible = True
                Me.Height = PanelHeight.CopyMoveFile
            End If
        End If

        ' Save runs for both events of a switch; the second call finds equal options and leaves
        ' Value unchanged.
        If _allowEdit Then
            Save()
            TargetLabel.Focus()
        End If
    End Sub

    Private Sub TargetFolderTextbox_ValueChanged(ByVal sender As Object, ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs) Handles TargetFolderTextbox.ValueChanged
        If _allowEdit Then
            Save()
        End If
    End Sub
#End Region
End Class
