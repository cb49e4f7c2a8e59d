''' <summary>
''' The design-time proxy as the designer and the server use it.
''' </summary>
Public Class ProxyTests

    ''' <summary>
    ''' One workflow per test, shared by the proxies and event handlers the test creates.
    ''' </summary>
    Private ReadOnly _workflow As New HostWorkflow()

    Private Function NewProxy(ByVal source As String, ByVal mode As ActivityOptions.FileOption, ByVal target As String) As FileIOActivityProxy
        ' The workflow provides a token named Entry Name, so paths that refer to %(Entry Name)
        ' resolve during validation while other names do not.
        _workflow.Tokens.Add(New Token("Entry Name"))
        Dim proxy As New FileIOActivityProxy()
        ' Initialize runs before the properties are set, and it subscribes the proxy to the
        ' workflow's ActivityPropertyChanged event.
        proxy.Initialize(_workflow)
        proxy.SetProperty("SourceOptions", New SourceOptions With {.SourceFolderAndFilename = source})
        ' CreateFolder is always True, so tests can check that it survives a round trip.
        proxy.SetProperty("ActivityOptions", New ActivityOptions With {.Mode = mode, .Target = target, .CreateFolder = True})
        Return proxy
    End Function

    Private Function PropertyChangedHandlers() As Object()
        ' Reads the private delegate field behind the ActivityPropertyChanged event by reflection
        ' and returns each subscriber's target object. With no subscribers the field is Nothing
        ' and an empty array is returned.
        Dim handler As [Delegate] = CType(GetType(HostWorkflow).GetField("ActivityPropertyChangedEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(_workflow), [Delegate])
        If handler Is Nothing Then Return New Object() {}
        Return handler.GetInvocationList().Select(Function(d) d.Target).ToArray()
    End Function

    <Fact>
    Public Sub ToolboxEntryComesFromTheAttributes()
        Dim proxyType As Type = GetType(FileIOActivityProxy)
        ' The toolbox entry is read entirely from attributes on the proxy type, including the
        ' runtime type it publishes.
        Assert.Equal("File IO", CType(Attribute.GetCustomAttribute(proxyType, GetType(DisplayNameAttribute)), DisplayNameAttribute).DisplayName)
        Assert.EndsWith("Toolkit", CType(Attribute.GetCustomAttribute(proxyType, GetType(CategoryAttribute)), CategoryAttribute).Category)
        Assert.StartsWith("Custom workflow activity to delete, rename, move, or copy", CType(Attribute.GetCustomAttribute(proxyType, GetType(DescriptionAttribute)), DescriptionAttribute).Description)
        Assert.Equal(New String() {"copy", "rename", "delete", "move"}, CType(Attribute.GetCustomAttribute(proxyType, GetType(ActivityKeywordsAttribute)), ActivityKeywordsAttribute).Keywords)
        Assert.Equal(GetType(FileIOActivity), CType(Attribute.GetCustomAttribute(proxyType, GetType(ActivityTypeAttribute)), ActivityTypeAttribute).ActivityType)
        Dim image = CType(Attribute.GetCustomAttribute(proxyType, GetType(DynamicActivityImageAttribute)), DynamicActivityImageAttribute)
        ' The image attribute names an embedded resource in the proxy's assembly, loaded here as a
        ' 16-pixel icon.
        Using stream As IO.Stream = proxyType.Assembly.GetManifestResourceStream(image.ImageName)
            Assert.Equal(16, New Drawing.Icon(stream).Width)
        End Using
    End Sub

    <Fact>
    Public Sub PropertiesAreReachedByName()
        Dim proxy As FileIOActivityProxy = NewProxy("C:\in\a.pdf", ActivityOptions.FileOption.Copy, "C:\out")
        Dim changed As New List(Of String)
        ' The handler is attached after NewProxy, so the two SetProperty calls made there are not
        ' counted.
        AddHandler _workflow.ActivityPropertyChanged, Sub(sender, e) changed.Add(e.PropertyName)

        ' Names are returned in this fixed order.
        Assert.Equal(New String() {"SourceOptions", "ActivityOptions", "LicenseDialog"}, proxy.GetPropertyNames())
        Dim options As New ActivityOptions With {.Mode = ActivityOptions.FileOption.Move}
        Assert.True(proxy.SetProperty("ActivityOptions", options))
        ' Setting an equal but different ActivityOptions object, or setting LicenseDialog, raises
        ' no change event and keeps the first instance, so exactly one name is recorded.
        proxy.SetProperty("ActivityOptions", New ActivityOptions With {.Mode = ActivityOptions.FileOption.Move})
        proxy.SetProperty("LicenseDialog", Nothing)
        Assert.Same(options, proxy.GetProperty("ActivityOptions"))
        Assert.Equal(New String() {"ActivityOptions"}, changed)
        ' The value is cast to the property's type without conversion, so a string for
        ' SourceOptions throws.
        Assert.Throws(Of InvalidCastException)(Function() proxy.SetProperty("SourceOptions", "C:\in\a.pdf"))
    End Sub

    <Fact>
    Public Sub SavedActivityReopensEqual()
        ' The token reference in the source path must survive the write and the read unchanged.
        Dim proxy As FileIOActivityProxy = NewProxy("C:\in\%(Entry Name).pdf", ActivityOptions.FileOption.Move, "C:\out")
        Dim text As New IO.StringWriter()
        ' The Using block disposes the writer, which flushes all XML into the StringWriter before
        ' it is read back.
        Using writer As XmlWriter = XmlWriter.Create(text)
            proxy.WriteXml(writer)
        End Using

        Dim reopened As New FileIOActivityProxy()
        Using reader As XmlReader = XmlReader.Create(New IO.StringReader(text.ToString()))
            reopened.ReadXml(reader)
        End Using
        ' Properties are compared by value, since the reopened proxy holds new objects.
        For Each name As String In proxy.GetPropertyNames()
            Assert.Equal(proxy.GetProperty(name), reopened.GetProperty(name))
        Next
        Assert.True(reopened.ActivityOptions.CreateFolder)
    End Sub

    <Theory>
    <InlineData(ActivityOptions.FileOption.Copy, "A destination folder must be supplied for Copy and Move options.")>
    <InlineData(ActivityOptions.FileOption.Move, "A destination folder must be supplied for Copy and Move options.")>
    <InlineData(ActivityOptions.FileOption.Rename, "A file name must be supplied for the Rename option.")>
    <InlineData(ActivityOptions.FileOption.Delete, Nothing)>
    Public Sub TargetIsRequiredUnlessDeleting(ByVal mode As ActivityOptions.FileOption, ByVal expectedError As String)
        ' Source and target are both empty. Only Delete accepts an empty target, while an empty
        ' source is an error in every mode.
        Dim proxy As FileIOActivityProxy = NewProxy("", mode, "")
        Assert.Equal(If(expectedError Is Nothing, New String() {}, New String() {expectedError}), proxy.Validate("ActivityOptions").Errors)
        Assert.Equal(New String() {"This property must be specified."}, proxy.Validate("SourceOptions").Errors)
    End Sub

    <Theory>
    <InlineData("C:\%(Missing)\a.pdf", "Token 'Missing' cannot be resolved in 'Source Folder and Filename'.", "Token 'Missing' cannot be resolved in 'Activity Options'.")>
    <InlineData("C:\%(Entry Name)\a.pdf", Nothing, Nothing)>
    <InlineData("C:\%(Entry Name#<code>#)\a.pdf", Nothing, Nothing)>
    <InlineData("C:\%(Entry Name)\%(Missing#x#).pdf", "Token 'Missing' cannot be resolved in 'Source Folder and Filename'.", "Token 'Missing' cannot be resolved in 'Activity Options'.")>
    Public Sub UnknownTokensAreWarnedAbout(ByVal path As String, ByVal sourceWarning As String, ByVal targetWarning As String)
        ' The same path serves as source and Rename target, so an unknown token gives one warning
        ' per field, named by the field's display name, and never an error.
        Dim proxy As FileIOActivityProxy = NewProxy(path, ActivityOptions.FileOption.Rename, path)
        Dim source As ValidationErrorCollection = proxy.Validate("SourceOptions")
        Dim target As ValidationErrorCollection = proxy.Validate("ActivityOptions")
        Assert.Empty(source.Errors)
        Assert.Equal(If(sourceWarning Is Nothing, New String() {}, New String() {sourceWarning}), source.Warnings)
        Assert.Equal(If(targetWarning Is Nothing, New String() {}, New String() {targetWarning}), target.Warnings)
    End Sub

    <Fact>
    Public Sub RenamedTokenIsRenamedInBothFields()
        Dim proxy As FileIOActivityProxy = NewProxy("C:\%(Old)\a.pdf", ActivityOptions.FileOption.Copy, "D:\%(Old#x#)")
        Dim refreshed As New List(Of String)
        Dim summaries As Integer = 0
        AddHandler proxy.PropertyRefreshRequested, Sub(name) refreshed.Add(name)
        AddHandler proxy.SummaryRefreshRequested, Sub(sender, e) summaries += 1

        ' Renaming rewrites both fields and keeps the #x# format part. Renaming a token that
        ' neither field uses requests no refresh, giving two property refreshes and one summary
        ' refresh in total.
        proxy.RenameToken("Old", "New", Nothing, Nothing, Nothing)
        proxy.RenameToken("Unused", "Other", Nothing, Nothing, Nothing)
        Assert.Equal("C:\%(New)\a.pdf", proxy.SourceOptions.SourceFolderAndFilename)
        Assert.Equal("D:\%(New#x#)", proxy.ActivityOptions.Target)
        Assert.Equal(New String() {"SourceOptions", "ActivityOptions"}, refreshed)
        Assert.Equal(1, summaries)
    End Sub

    <Fact>
    Public Sub WorkflowRevalidatesWhenTheTokensMayHaveChanged()
        Dim proxy As FileIOActivityProxy = NewProxy("C:\a.pdf", ActivityOptions.FileOption.Delete, "")
        Dim revalidations As Integer = 0
        AddHandler _workflow.ValidationRefreshed, Sub(sender, e) revalidations += 1
        ' Notifications are raised through the interface, as the workflow raises them.
        Dim target As IWorkflowNotifyTarget = proxy
        Assert.Contains(proxy, PropertyChangedHandlers())

        ' Adding, copying and a plain PropertyChanged update leave validation alone.
        target.OnActivityAdded(_workflow, proxy)
        target.OnActivityCopied(_workflow, proxy, New FileIOActivityProxy())
        target.OnActivityUpdated(_workflow, proxy, "PropertyChanged")
        Assert.Equal(0, revalidations)
        ' Moving, removing and a ProvidedTokensChanged update each refresh validation once, giving
        ' 3.
        target.OnActivityMoved(_workflow, proxy, Nothing, 0)
        target.OnActivityRemoved(_workflow, proxy, Nothing, 0)
        target.OnActivityUpdated(_workflow, proxy, "ProvidedTokensChanged")
        Assert.Equal(3, revalidations)

        ' Uninitialize undoes the subscription made by Initialize.
        proxy.Uninitialize(_workflow)
        Assert.DoesNotContain(proxy, PropertyChangedHandlers())
    End Sub

    <Fact>
    Public Sub PublishHandsTheValuesToTheRuntimeActivity()
        Dim proxy As FileIOActivityProxy = NewProxy("C:\in\a.pdf", ActivityOptions.FileOption.Copy, "C:\out")
        ' LicenseDialog holds any string and is published unchanged.
        proxy.LicenseDialog = "shown"
        Dim publisher As New HostPublisher()
        ' Publish creates the runtime FileIOActivity and copies each of the three property values
        ' onto it.
        proxy.Publish(publisher)

        Dim activity As FileIOActivity = Assert.IsType(Of FileIOActivity)(publisher.Activity)
        Assert.Equal(proxy.SourceOptions, activity.SourceOptions)
        Assert.Equal(proxy.ActivityOptions, activity.ActivityOptions)
        Assert.Equal("shown", activity.LicenseDialog)
    End Sub

End Class
