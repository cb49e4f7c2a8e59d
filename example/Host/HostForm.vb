''' <summary>
''' The example host. It plays the workflow designer, which shows the activity's toolbox entry,
''' edits its properties and lists its validation messages, and the workflow server, which
''' publishes the saved activity and runs it. Start it with the file that keeps the activity.
''' </summary>
Public Class HostForm
    Inherits Form

    ''' <summary>
    ''' The path is read at start-up and on every Run, and Save overwrites it. Run therefore works
    ''' on the saved file, not on the edits shown in the form.
    ''' </summary>
    Private ReadOnly _path As String
    Private ReadOnly _workflow As New HostWorkflow()
    Private ReadOnly _proxy As FileIOActivityProxy
    Private ReadOnly _messages As New ListBox With {.Width = 460, .Height = 100}
    Private ReadOnly _runResult As New Label With {.AutoSize = True, .MaximumSize = New Size(460, 0)}

    Public Shared Sub Main(ByVal args As String())
        ' With no argument, the host opens activity.xml in the working folder.
        Application.Run(New HostForm(If(args.Length > 0, args(0), "activity.xml")))
    End Sub

    Public Sub New(ByVal path As String)
        _path = path
        Text = "FileIO example host: " & path
        Size = New Size(500, 720)
        ' The tokens that this example's workflow provides.
        _workflow.Tokens.Add(New Token("Entry Name"))
        _workflow.Tokens.Add(New Token("Folder"))
        ' The proxy is read before Initialize because ReadXml needs no workflow. Property changes
        ' reach the workflow only after Initialize.
        _proxy = ReadActivity()
        _proxy.Initialize(_workflow)
        ' Each change or revalidation request rebuilds the whole message list, so every property
        ' is validated again and not only the one that changed.
        AddHandler _workflow.ActivityPropertyChanged, Sub(sender, e) RefreshMessages()
        AddHandler _workflow.ValidationRefreshed, Sub(sender, e) RefreshMessages()

        Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoScroll = True}
        Controls.Add(panel)
        panel.Controls.Add(ToolboxEntry())
        ' Only properties marked with CustomEditControlAttribute get an editor, in SortIndex
        ' order. Each such property must also carry SortIndex and DisplayName attributes, because
        ' their Index and DisplayName are read without a check.
        For Each editedProperty As PropertyInfo In GetType(FileIOActivityProxy).GetProperties().Where(Function(p) p.IsDefined(GetType(CustomEditControlAttribute), True)).OrderBy(Function(p) p.GetCustomAttribute(Of SortIndexAttribute)().Index)
            panel.Controls.Add(New Label With {.AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Text = editedProperty.GetCustomAttribute(Of DisplayNameAttribute)().DisplayName})
            panel.Controls.Add(CreateEditor(editedProperty.Name, editedProperty.GetCustomAttribute(Of CustomEditControlAttribute)().ControlType))
        Next
        panel.Controls.Add(New Label With {.AutoSize = True, .Font = New Font(Font, FontStyle.Bold), .Text = "Validation"})
        panel.Controls.Add(_messages)
        Dim saveButton As New Button With {.Text = "Save"}
        AddHandler saveButton.Click, Sub(sender, e) SaveActivity()
        Dim runButton As New Button With {.Text = "Run"}
        AddHandler runButton.Click, Sub(sender, e) RunActivity()
        panel.Controls.AddRange(New Control() {saveButton, runButton, _runResult})
        ' This first pass shows the messages for the activity as loaded, before any edit.
        RefreshMessages()
    End Sub

    Private Function ToolboxEntry() As Control
        Dim proxyType As Type = GetType(FileIOActivityProxy)
        Dim entry As New FlowLayoutPanel With {.AutoSize = True}
        ' The icon name must match a manifest resource exactly. Otherwise the stream is Nothing
        ' and creating the Icon fails.
        Using stream As Stream = proxyType.Assembly.GetManifestResourceStream(proxyType.GetCustomAttribute(Of DynamicActivityImageAttribute)().ImageName)
            entry.Controls.Add(New PictureBox With {.Image = New Icon(stream).ToBitmap(), .Size = New Size(16, 16)})
        End Using
        entry.Controls.Add(New Label With {.AutoSize = True, .MaximumSize = New Size(440, 0), .Text = String.Join(Environment.NewLine,
            proxyType.GetCustomAttribute(Of DisplayNameAttribute)().DisplayName & " (" & proxyType.GetCustomAttribute(Of CategoryAttribute)().Category & ")",
            proxyType.GetCustomAttribute(Of DescriptionAttribute)().Description,
            "Keywords: " & String.Join(", ", proxyType.GetCustomAttribute(Of ActivityKeywordsAttribute)().Keywords),
            "Runs as: " & proxyType.GetCustomAttribute(Of ActivityTypeAttribute)().ActivityType.FullName)})
        Return entry
    End Function

    Private Function CreateEditor(ByVal propertyName As String, ByVal editorType As Type) As Control
        ' The editor type must derive from EditPanelControlBase and have a parameterless
        ' constructor.
        Dim editor As EditPanelControlBase = CType(Activator.CreateInstance(editorType), EditPanelControlBase)
        ' Mono's font is not the designer's: without rescaling the fields follow the width set here.
        editor.AutoScaleMode = AutoScaleMode.None
        editor.Width = 440
        ' Context is set first because its setter calls OnContextChanged, where an editor such as
        ' LicenseControl loads its state. Setting Value raises ValueChanged, but no handler is
        ' attached yet, so loading a value does not write it back to the proxy.
        editor.Context = New EditPanelContext(_proxy)
        editor.Value = _proxy.GetProperty(propertyName)
        ' The lambda captures this editor and property name, so each editor writes only its own
        ' property.
        AddHandler editor.ValueChanged, Sub(sender, e) _proxy.SetProperty(propertyName, editor.Value)
        Return editor
    End Function

    Private Sub RefreshMessages()
        _messages.Items.Clear()
        For Each name As String In _proxy.GetPropertyNames()
            ' Validate returns a new collection on each call, so messages never pile up across
            ' refreshes.
            Dim messages As ValidationErrorCollection = _proxy.Validate(name)
            _messages.Items.AddRange(messages.Errors.Select(Function(m) "Error in " & name & ": " & m).ToArray())
            _messages.Items.AddRange(messages.Warnings.Select(Function(m) "Warning in " & name & ": " & m).ToArray())
        Next
    End Sub

    Private Function ReadActivity() As FileIOActivityProxy
        Dim proxy As New FileIOActivityProxy()
        ' A missing file leaves a proxy with default values. The first Save then creates the file.
        If File.Exists(_path) Then
            Using reader As XmlReader = XmlReader.Create(_path)
                proxy.ReadXml(reader)
            End Using
        End If
        Return proxy
    End Function

    Private Sub SaveActivity()
        ' Indented output keeps the saved file readable. Any existing file is overwritten.
        Using writer As XmlWriter = XmlWriter.Create(_path, New XmlWriterSettings With {.Indent = True})
            _proxy.WriteXml(writer)
        End Using
    End Sub

    ''' <summary>
    ''' The server's part: publishes the saved activity to a new runtime activity and runs it.
    ''' </summary>
    Private Sub RunActivity()
        ' HostPublisher creates the runtime activity on its first AssignToProperty. Publish must
        ' assign at least one property, or Activity stays Nothing and execution fails.
        Dim publisher As New HostPublisher()
        ' A fresh proxy is read from disk, so unsaved edits are not run.
        ReadActivity().Publish(publisher)
        Dim activity As CustomProfileActivity = CType(publisher.Activity, CustomProfileActivity)
        Dim status As ActivityExecutionStatus = New ActivityExecutionContext().ExecuteActivity(activity)
        ' The status comes first, then each tracked error message on its own line.
        _runResult.Text = "Status: " & status.ToString() & Environment.NewLine & String.Join(Environment.NewLine, activity.TrackedErrors)
    End Sub

End Class
