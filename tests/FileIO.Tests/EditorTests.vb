''' <summary>
''' The property editors as the designer creates them: Context on the proxy, Value from
''' GetProperty, and each changed Value handed back through SetProperty.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' xUnit builds a new EditorTests instance for every test, so each test gets a fresh proxy.
    ''' </summary>
    Private ReadOnly _proxy As New FileIOActivityProxy()

    ''' <summary>
    ''' Value is loaded before the ValueChanged handler is attached, so loading the initial value
    ''' never writes back into the proxy; only later edits reach SetProperty.
    ''' </summary>
    Private Function Open(ByVal editor As EditPanelControlBase, ByVal propertyName As String) As EditPanelControlBase
        editor.Context = New EditPanelContext(_proxy)
        editor.Value = _proxy.GetProperty(propertyName)
        AddHandler editor.ValueChanged, Sub(sender, e) _proxy.SetProperty(propertyName, editor.Value)
        Return editor
    End Function

    ''' <summary>Types text into a text field editor.</summary>
    Private Shared Sub Type(ByVal textbox As Control, ByVal text As String)
        ' Controls(0) is the inner TextBox of the edit control, and setting its Text is what the
        ' editor sees as a user edit.
        textbox.Controls(0).Text = text
    End Sub

    <Fact>
    Public Sub SourceEditorShowsAndSavesThePath()
        _proxy.SourceOptions = New SourceOptions With {.SourceFolderAndFilename = "C:\in\a.pdf"}
        Dim editor As EditPanelControlBase = Open(New SourceFolderAndFilenameControl(), "SourceOptions")
        Dim textbox = CType(editor.Controls("SourceFolderAndFilenameTextbox"), TextboxEditControl)
        Assert.Equal("C:\in\a.pdf", textbox.Value)
        Assert.Same(editor.Context, textbox.Context)

        ' Saving without an edit must keep the very same object, not a copy.
        Dim loaded As Object = editor.Value
        editor.Save()
        Assert.Same(loaded, editor.Value)
        ' The change is written through SetProperty at once, and the editor then exposes the
        ' proxy's own object.
        Type(textbox, "C:\in\b.pdf")
        Assert.Equal("C:\in\b.pdf", _proxy.SourceOptions.SourceFolderAndFilename)
        Assert.Same(_proxy.SourceOptions, editor.Value)

        ' ReadOnly reaches the inner TextBox. A context over an object that is not the proxy
        ' leaves the child editor's Context as Nothing.
        editor.ReadOnly = True
        Assert.True(CType(textbox.Controls(0), TextBox).ReadOnly)
        Dim other As New SourceFolderAndFilenameControl() With {.Context = New EditPanelContext(New Object())}
        Assert.Null(CType(other.Controls("SourceFolderAndFilenameTextbox"), TextboxEditControl).Context)
    End Sub

    <Theory>
    <InlineData(ActivityOptions.FileOption.Delete, "DeleteRadioButton", "", False, 84)>
    <InlineData(ActivityOptions.FileOption.Rename, "RenameRadioButton", "New File Name:", False, 136)>
    <InlineData(ActivityOptions.FileOption.Copy, "CopyRadioButton", "Destination Folder:", True, 156)>
    <InlineData(ActivityOptions.FileOption.Move, "MoveRadioButton", "Destination Folder:", True, 156)>
    Public Sub OptionsEditorLaysOutEachMode(ByVal mode As ActivityOptions.FileOption, ByVal radioButton As String, ByVal label As String, ByVal createFolderShown As Boolean, ByVal height As Integer)
        ' Start from another mode, so that loading this one changes the layout.
        _proxy.ActivityOptions = New ActivityOptions With {.Mode = If(mode = ActivityOptions.FileOption.Rename, ActivityOptions.FileOption.Copy, ActivityOptions.FileOption.Rename)}
        Dim editor As EditPanelControlBase = Open(New ActivityOptionsControl(), "ActivityOptions")
        ' Assigning Value after Open reloads the editor in the new mode and lays it out again.
        editor.Value = New ActivityOptions With {.Mode = mode}

        Assert.Equal(New String() {radioButton}, editor.Controls.OfType(Of RadioButton)().Where(Function(r) r.Checked).Select(Function(r) r.Name))
        Assert.Equal(label, editor.Controls("TargetLabel").Text)
        Assert.Equal(label <> "", editor.Controls("TargetLabel").Visible)
        Assert.Equal(label <> "", editor.Controls("TargetFolderTextbox").Visible)
        Assert.Equal(createFolderShown, editor.Controls("CreateCheckBox").Visible)
        ' Delete has no target row and is 84 high. Rename adds the label and text box row, giving
        ' 136 (52 more), and Copy or Move add the create folder check box, giving 156 (20 more).
        Assert.Equal(height, editor.Height)
    End Sub

    <Fact>
    Public Sub OptionsEditorSavesEachChange()
        _proxy.ActivityOptions = New ActivityOptions With {.Mode = ActivityOptions.FileOption.Rename, .Target = "b.pdf"}
        Dim editor As EditPanelControlBase = Open(New ActivityOptionsControl(), "ActivityOptions")
        Dim loaded As Object = editor.Value
        editor.Save()
        Assert.Same(loaded, editor.Value)

        ' Checking a radio button saves the new mode immediately.
        CType(editor.Controls("CopyRadioButton"), RadioButton).Checked = True
        Assert.Equal(ActivityOptions.FileOption.Copy, _proxy.ActivityOptions.Mode)
        Type(editor.Controls("TargetFolderTextbox"), "C:\out")
        Assert.Equal("C:\out", _proxy.ActivityOptions.Target)
        Dim createFolder As Control = editor.Controls("CreateCheckBox")
        ' OnClick is protected, so it is invoked by reflection to simulate a click, which toggles
        ' the check box from unchecked to checked.
        GetType(CheckBox).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(createFolder, New Object() {EventArgs.Empty})
        ' A fresh ActivityOptions compares equal here, so this one assertion checks all three
        ' saved values.
        Assert.Equal(New ActivityOptions With {.Mode = ActivityOptions.FileOption.Copy, .Target = "C:\out", .CreateFolder = True}, _proxy.ActivityOptions)
        Assert.Same(_proxy.ActivityOptions, editor.Value)

        editor.ReadOnly = True
        ' Read-only disables every radio button and the check box, and makes the target text box
        ' read-only.
        Assert.All(editor.Controls.OfType(Of ButtonBase)(), Sub(button) Assert.False(button.Enabled))
        Assert.True(CType(editor.Controls("TargetFolderTextbox").Controls(0), TextBox).ReadOnly)
    End Sub

    <Fact>
    Public Sub LicencePanelShowsTheActivityIsNotLicensed()
        Dim editor As EditPanelControlBase = Open(New LicenseControl(), "LicenseDialog")
        ' With no licence available, the panel reports the NotFound status.
        Assert.Equal("This activity is not licensed (NotFound).", editor.Controls("StatusLabel").Text)
    End Sub

End Class
