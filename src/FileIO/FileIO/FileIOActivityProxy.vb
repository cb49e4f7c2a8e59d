' Designer-side counterpart of FileIOActivity: it holds a source path, the file operation options
' and a license dialog value as three named properties. It exposes them to the workflow designer
' through GetPropertyNames, GetProperty, SetProperty and XML read and write. Publish hands them to
' the runtime activity's properties of the same names. Each setter raises a change notification
' only when the new value differs from the stored one. Validation requires a source path and, for
' Copy, Move and Rename, a target, then warns about any %(...) token in those strings that the
' token service cannot find for this activity. Token renames rewrite the stored strings, and
' structural changes to the workflow trigger revalidation.
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Workflow.ComponentModel.Design
Imports System.Windows.Forms
Imports Laserfiche.Workflow.Activity.Base
Imports Laserfiche.Project
Imports Laserfiche.Workflow.ComponentModel
Imports Laserfiche.Workflow.Designer.Base
Imports Laserfiche.Custom.Activities.Design

Namespace FileIO.FileIO
''' <summary>
''' DefaultProperty makes SourceOptions the property the designer selects first, and the keywords
''' let the activity be found by searching for any of the four operations.
''' </summary>
<ActivityType(GetType(FileIOActivity)), DisplayName("File IO"), Description("Custom workflow activity to delete, rename, move, or copy Windows File Directory files, Version 10.0.3  Copyright 2013-2022 Altador LLC")> _
<Category("Altador Toolkit")> _
<DynamicActivityImage("FileIO.ico", True)> _
<ActivityKeywords(New String() {"copy", "rename", "delete", "move"})> _
<DefaultProperty("SourceOptions")> _
Public Class FileIOActivityProxy
Inherits CustomProfileActivityProxy
Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget

    ''' <summary>
    ''' These names are the keys shared by GetProperty, SetProperty, the XML serializer, Publish and
    ''' ValidateProperty, and Publish assigns by name, so they must match the property names on
    ''' FileIOActivity.
    ''' </summary>
    Protected Const SourceOptionsPropertyName As String = "SourceOptions"
    Protected Const ActivityOptionsPropertyName As String = "ActivityOptions"
    Protected Const LicenseDialogPropertyName As String = "LicenseDialog"

    ''' <summary>
    ''' The options start as new objects, so the getters return an instance until some assignment
    ''' replaces it.
    ''' </summary>
    Private _SourceOptions As New SourceOptions
    Private _ActivityOptions As New ActivityOptions
    Private _LicenseDialog As Object = Nothing

    <DisplayName("Source Folder And Filename")> _
    <Category("General"), SortIndex(12), CustomEditControl(GetType(SourceFolderAndFilenameControl))> _
    Public Property SourceOptions() As SourceOptions
        Get
            Return _SourceOptions
        End Get
        Set(value As SourceOptions)
            ' Skipping equal values keeps OnPropertyChanged, and whatever the designer does in
            ' response, from running on assignments that change nothing.
            If Not Object.Equals(_SourceOptions, value) Then
                Dim oldValue As SourceOptions = _SourceOptions
                _SourceOptions = value
                Me.OnPropertyChanged(SourceOptionsPropertyName, oldValue, value)
            End If
        End Set
    End Property

    <DisplayName("Activity Options")> _
    <Category("General"), SortIndex(14), CustomEditControl(GetType(ActivityOptionsControl))> _
    Public Property ActivityOptions() As ActivityOptions
        Get
            Return _ActivityOptions
        End Get
        Set(value As ActivityOptions)
            If Not Object.Equals(_ActivityOptions, value) Then
                Dim oldValue As ActivityOptions = _ActivityOptions
                _ActivityOptions = value
                Me.OnPropertyChanged(ActivityOptionsPropertyName, oldValue, value)
            End If
        End Set
    End Property

    <DisplayName("License Dialog")> _
    <Category("General"), SortIndex(16), CustomEditControl(GetType(LicenseControl))> _
    Public Property LicenseDialog() As Object
        Get
            Return _LicenseDialog
        End Get
        Set(value As Object)
            If Not Object.Equals(_LicenseDialog, value) Then
                Dim oldValue As Object = _LicenseDialog
                _LicenseDialog = value
                Me.OnPropertyChanged(LicenseDialogPropertyName, oldValue, value)
            End If
        End Set
    End Property

    Public Overridable Sub OnActivityAdded(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow, ByVal activity As Laserfiche.Workflow.ComponentModel.IActivityProxyEx) Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget.OnActivityAdded
        'Placeholder
    End Sub

    Public Overridable Sub OnActivityMoved(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow, ByVal activity As Laserfiche.Workflow.ComponentModel.IActivityProxyEx, ByVal previousParent As Laserfiche.Workflow.ComponentModel.ICompositeActivityProxyEx, ByVal previousIndex As Integer) Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget.OnActivityMoved
        ' Moving or removing an activity changes the workflow's structure, so validation,
        ' including the token warnings from ResolveTokens, is recomputed.
        workflow.RefreshValidation()

    End Sub

    Public Overridable Sub OnActivityRemoved(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow, ByVal activity As Laserfiche.Workflow.ComponentModel.IActivityProxyEx, ByVal previousParent As Laserfiche.Workflow.ComponentModel.ICompositeActivityProxyEx, ByVal previousIndex As Integer) Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget.OnActivityRemoved
        workflow.RefreshValidation()

    End Sub

    Public Overridable Sub OnActivityCopied(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow, ByVal source As Laserfiche.Workflow.ComponentModel.IActivityProxyEx, ByVal copy As Laserfiche.Workflow.ComponentModel.IActivityProxyEx) Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget.OnActivityCopied
        'Placeholder
    End Sub

    Public Overridable Sub OnActivityUpdated(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow, ByVal activity As Laserfiche.Workflow.ComponentModel.IActivityProxyEx, ByVal reason As String) Implements Laserfiche.Workflow.ComponentModel.IWorkflowNotifyTarget.OnActivityUpdated
        ' Only this reason triggers revalidation, because a change in provided tokens can turn an
        ' unresolved-token warning on or off.
        If reason = "ProvidedTokensChanged" Then
            workflow.RefreshValidation()
        End If
    End Sub

    Protected Overrides Sub OnTokenRenamed(ByVal oldName As String, ByVal newName As String, ByVal source As Object, ByVal part As String, ByVal data As Object)
        MyBase.OnTokenRenamed(oldName, newName, source, part, data)

        ' Records whether either string changed, so the summary is refreshed at most once per
        ' rename even when both strings held the token.
        Dim summaryRequiresRefresh As Boolean = False

        ' Update SourceFolderAndFilename
        Dim sourceFolderAndFilename As String = Nothing
        ' When TryUpdateNameOfTokens reports a change, the rewritten string comes back through its
        ' last argument; otherwise the stored path stays as it was.
        If MyBase.TryUpdateNameOfTokens(SourceOptions.SourceFolderAndFilename, oldName, newName, part, data, sourceFolderAndFilename) Then
            ' The option object is changed in place rather than through the setter, so no
            ' OnPropertyChanged fires; the explicit NotifyPropertyRefresh below is what makes the
            ' edit control show the new text.
            SourceOptions.SourceFolderAndFilename = sourceFolderAndFilename

            ' Refresh UI control
            MyBase.NotifyPropertyRefresh(SourceOptionsPropertyName)

            summaryRequiresRefresh = True
        End If

        ' Update ActivityOptions.Target
        Dim target As String = Nothing
        ' The same rename is applied to Target, which holds a folder for Copy and Move and a file
        ' name for Rename.
        If MyBase.TryUpdateNameOfTokens(ActivityOptions.Target, oldName, newName, part, data, target) Then
            ActivityOptions.Target = target

            ' Refresh UI control
            MyBase.NotifyPropertyRefresh(ActivityOptionsPropertyName)

            summaryRequiresRefresh = True
        End If

        ' Refresh the activity summary
        If summaryRequiresRefresh Then
            MyBase.RefreshActivitySummary()
        End If

    End Sub

    Public Overrides Sub Initialize(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow)
        MyBase.Initialize(workflow)

        If Not Object.Equals(workflow, Nothing) Then
            ' This subscription is paired with the RemoveHandler in Uninitialize; a new delegate
            ' for the same method and instance compares equal, so the removal detaches this
            ' handler.
            AddHandler workflow.ActivityPropertyChanged, New EventHandler(Of Laserfiche.Workflow.ComponentModel.PropertyChangedEventArgs)(AddressOf Workflow_ActivityPropertyChanged)
        End If
    End Sub

    Public Overrides Sub Uninitialize(ByVal workflow As Laserfiche.Workflow.ComponentModel.IWorkflow)
        MyBase.Uninitialize(workflow)

        If Not Object.Equals(workflow, Nothing) Then
            RemoveHandler workflow.ActivityPropertyChanged, New EventHandler(Of Laserfiche.Workflow.ComponentModel.PropertyChangedEventArgs)(AddressOf Workflow_ActivityPropertyChanged)
        End If
    End Sub

    Public Overrides Function GetPropertyNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' The result is the base list followed by the three names here, e.g. base names {A, B}
        ' give {A, B, SourceOptions, ActivityOptions, LicenseDialog}, returned read-only.
        Return New List(Of String)(MyBase.GetPropertyNames()) From {SourceOptionsPropertyName, ActivityOptionsPropertyName, LicenseDialogPropertyName}.AsReadOnly()
    End Function

    Public Overrides Function GetProperty(ByVal propertyName As String) As Object
        ' Names are compared exactly and case-sensitively; any name not listed here falls through
        ' to the base class.
        If propertyName = SourceOptionsPropertyName Then
            Return Me.SourceOptions
        ElseIf propertyName = ActivityOptionsPropertyName Then
            Return Me.ActivityOptions
        ElseIf propertyName = LicenseDialogPropertyName Then
            Return Me.LicenseDialog
        Else
            Return MyBase.GetProperty(propertyName)
        End If
    End Function

    Public Overrides Function SetProperty(ByVal propertyName As String, ByVal value As Object) As Boolean
        If propertyName = SourceOptionsPropertyName Then
            ' CType throws InvalidCastException for a value of another type, while Nothing passes
            ' through to the setter; True tells the caller the name was handled here.
            Me.SourceOptions = CType(value, SourceOptions)
            Return True

        ElseIf propertyName = ActivityOptionsPropertyName Then
            Me.ActivityOptions = CType(value, ActivityOptions)
            Return True
        ElseIf propertyName = LicenseDialogPropertyName Then
            Me.LicenseDialog = value
            Return True

        Else
            Return MyBase.SetProperty(propertyName, value)
        End If
    End Function

    Public Overrides Sub Publish(ByVal publisher As Laserfiche.Workflow.ComponentModel.IWorkflowProxyPublisher)
        MyBase.Publish(publisher)

        ' Each designer value is assigned to the runtime FileIOActivity property with the matching
        ' name, which is how the settings reach Execute.
        publisher.AssignToProperty(Me, SourceOptionsPropertyName, Me.SourceOptions)
        publisher.AssignToProperty(Me, ActivityOptionsPropertyName, Me.ActivityOptions)
        publisher.AssignToProperty(Me, LicenseDialogPropertyName, Me.LicenseDialog)
    End Sub

    Protected Overrides Sub ReadProperties(ByVal reader As System.Xml.XmlReader)
        MyBase.ReadProperties(reader)

        ' The properties are read in the same order WriteProperties writes them, after the base
        ' class has read its own.
        Me.SourceOptions = PropertySerializer.Deserialize(Of SourceOptions)(reader, SourceOptionsPropertyName)
        Me.ActivityOptions = PropertySerializer.Deserialize(Of ActivityOptions)(reader, ActivityOptionsPropertyName)
        Me.LicenseDialog = PropertySerializer.Deserialize(Of Object)(reader, LicenseDialogPropertyName)
    End Sub

    Protected Overrides Sub WriteProperties(ByVal writer As System.Xml.XmlWriter)
        MyBase.WriteProperties(writer)

        PropertySerializer.Serialize(Of SourceOptions)(Me.SourceOptions, writer, SourceOptionsPropertyName)
        PropertySerializer.Serialize(Of ActivityOptions)(Me.ActivityOptions, writer, ActivityOptionsPropertyName)
        PropertySerializer.Serialize(Of Object)(Me.LicenseDialog, writer, LicenseDialogPropertyName)
    End Sub

    Protected Overrides Sub ValidateProperty(ByVal propertyName As String, ByVal collection As IValidationErrorCollection)
        ' The base check runs for every property first, and then at most one of the checks below
        ' matches the name.
        MyBase.ValidateProperty(propertyName, collection)
        If propertyName = SourceOptionsPropertyName Then
            ValidateProperty_SourceOptions(collection)
        End If
        If propertyName = ActivityOptionsPropertyName Then
            ValidateProperty_ActivityOptions(collection)
        End If
        If propertyName = LicenseDialogPropertyName Then
            ValidateProperty_LicenseDialog(collection)
        End If
    End Sub

    Protected Overridable Sub ValidateProperty_SourceOptions(ByVal collection As IValidationErrorCollection)
        ' An empty or Nothing path is an error; otherwise only unresolved tokens are reported, as
        ' warnings.
        If (String.IsNullOrEmpty(Me.SourceOptions.SourceFolderAndFilename)) Then
            collection.AddError("This property must be specified.")

        Else
            ResolveTokens(collection, "Source Folder and Filename", Me.SourceOptions.SourceFolderAndFilename)

        End If

    End Sub

    ''' <summary>
    ''' Delete has no branch here, so its Target is never checked.
    ''' </summary>
    Protected Overridable Sub ValidateProperty_ActivityOptions(ByVal collection As IValidationErrorCollection)
        'Destination folder must be supplied when doing copy/move
        If ((Me.ActivityOptions.Mode = ActivityOptions.FileOption.Move) Or (Me.ActivityOptions.Mode = ActivityOptions.FileOption.Copy)) Then
            ' Copy and Move share one message because both read Target as a destination folder.
            If (String.IsNullOrEmpty(Me.ActivityOptions.Target)) Then
                collection.AddError("A destination folder must be supplied for Copy and Move options.")

            Else
                ResolveTokens(collection, "Activity Options", Me.ActivityOptions.Target)

            End If

            'Name must be supplied for rename
        ElseIf ((Me.ActivityOptions.Mode = ActivityOptions.FileOption.Rename)) Then
            If (String.IsNullOrEmpty(Me.ActivityOptions.Target)) Then
                collection.AddError("A file name must be supplied for the Rename option.")

            Else
                ResolveTokens(collection, "Activity Options", Me.ActivityOptions.Target)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds nothing to the collection; the license is checked only when FileIOActivity runs.
    ''' </summary>
    Protected Overridable Sub ValidateProperty_LicenseDialog(ByVal collection As IValidationErrorCollection)

    End Sub

    ''' <summary>
    ''' Receives the events subscribed in Initialize and takes no action.
    ''' </summary>
    Private Sub Workflow_ActivityPropertyChanged(ByVal sender As Object, ByVal e As Laserfiche.Workflow.ComponentModel.PropertyChangedEventArgs)

    End Sub

    ''' <summary>
    ''' Reports each %(...) token in tokenValue that does not name a token available to this
    ''' activity; tokenPropertyName only labels the warning.
    ''' </summary>
    Private Sub ResolveTokens(ByVal collection As IValidationErrorCollection, ByVal tokenPropertyName As String, ByVal tokenValue As String)
        Dim tokens As List(Of Laserfiche.Workflow.ComponentModel.Token) = Me.GetTokenService().RetrieveTokenDataFromContextActivity(Me).GetAllTokens()
        ' The first branch matches a token with a trailing code, "%(Name#code#)", and captures
        ' Name in group 1. The second matches "%(Name)" and captures Name in group 2. The earlier
        ' branch is tried first, so the code does not end up in the captured name. A name holds no
        ' ")" or "#", so each match ends with its own token.
        For Each match As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(tokenValue, "%\(([^)#]+)\#.+?\#\)|%\(([^)#]+)\)")

            ' Group 1 is empty when the plain form matched, so the name is taken from group 2,
            ' e.g. "%(Date#yyyy#)" gives "Date" and "%(Entry Name)" gives "Entry Name".
            Dim sTokenWithoutTokenCode As String = CStr(IIf(match.Groups(1).Length = 0, match.Groups(2).ToString(), match.Groups(1).ToString()))

            ' The lookup is an exact, case-sensitive match on FullName, and a miss is only a
            ' warning, so the workflow still validates.
            If Not tokens.Exists(Function(t) t.FullName = sTokenWithoutTokenCode) Then
                collection.AddWarning(String.Format("Token '{0}' cannot be resolved in '{1}'.", sTokenWithoutTokenCode, tokenPropertyName))
            End If
        Next match

    End Sub

End Class
End Namespace
