' Stand-in for the workflow designer's SDK (the Laserfiche.Workflow.Activity.Base,
' Laserfiche.Workflow.Designer.Base and Laserfiche.Custom.Activities.Design namespaces), which
' can't be had here: the attributes the designer reads and the base of an activity proxy.
Imports Laserfiche.Workflow.ComponentModel

Namespace Laserfiche.Workflow.Activity.Base

    ''' <summary>
    ''' Names the runtime activity that a proxy is published to.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class ActivityTypeAttribute
        Inherits Attribute

        Public Sub New(ByVal activityType As Type)
            Me.ActivityType = activityType
        End Sub

        Public ReadOnly Property ActivityType As Type
    End Class

    ''' <summary>
    ''' Names the toolbox icon; isResource says that it is a resource of the proxy's assembly.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class DynamicActivityImageAttribute
        Inherits Attribute

        Public Sub New(ByVal imageName As String, ByVal isResource As Boolean)
            Me.ImageName = imageName
        End Sub

        Public ReadOnly Property ImageName As String
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class ActivityKeywordsAttribute
        Inherits Attribute

        Public Sub New(ByVal keywords As String())
            Me.Keywords = keywords
        End Sub

        Public ReadOnly Property Keywords As String()
    End Class

End Namespace

Namespace Laserfiche.Workflow.Designer.Base

    ''' <summary>
    ''' The place of a property in the designer's property pane.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class SortIndexAttribute
        Inherits Attribute

        Public Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer
    End Class

    ''' <summary>
    ''' The editor, an EditPanelControlBase, that the designer creates for a property.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public Class CustomEditControlAttribute
        Inherits Attribute

        Public Sub New(ByVal controlType As Type)
            Me.ControlType = controlType
        End Sub

        Public ReadOnly Property ControlType As Type
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities.Design

    ''' <summary>
    ''' Base of an activity's design-time proxy. The designer edits, validates, saves and publishes
    ''' the activity through it; the properties themselves belong to the derived class.
    ''' </summary>
    Public MustInherit Class CustomProfileActivityProxy
        Implements IActivityProxyEx

        Private _workflow As IWorkflow

        ''' <summary>Raised when the editor of a property must load its value again.</summary>
        Public Event PropertyRefreshRequested(ByVal propertyName As String)
        ''' <summary>Raised when the activity's summary must be drawn again.</summary>
        Public Event SummaryRefreshRequested As EventHandler

        Public Overridable Sub Initialize(ByVal workflow As IWorkflow)
            _workflow = workflow
        End Sub

        Public Overridable Sub Uninitialize(ByVal workflow As IWorkflow)
            _workflow = Nothing
        End Sub

        Public Overridable Function GetPropertyNames() As ReadOnlyCollection(Of String)
            Return New List(Of String)().AsReadOnly()
        End Function

        Public Overridable Function GetProperty(ByVal propertyName As String) As Object
            Throw New ArgumentException("Unknown property '" & propertyName & "'.", "propertyName")
        End Function

        Public Overridable Function SetProperty(ByVal propertyName As String, ByVal value As Object) As Boolean
            Return False
        End Function

        Public Overridable Sub Publish(ByVal publisher As IWorkflowProxyPublisher)
        End Sub

        ''' <summary>Saves the activity as one element that holds its properties.</summary>
        Public Sub WriteXml(ByVal writer As XmlWriter)
            writer.WriteStartElement("Activity")
            WriteProperties(writer)
            writer.WriteEndElement()
        End Sub

        Public Sub ReadXml(ByVal reader As XmlReader)
            reader.ReadStartElement("Activity")
            ReadProperties(reader)
            reader.ReadEndElement()
        End Sub

        Public Function Validate(ByVal propertyName As String) As ValidationErrorCollection
            Dim collection As New ValidationErrorCollection()
            ValidateProperty(propertyName, collection)
            Return collection
        End Function

        ''' <summary>Called by the designer when a token of the workflow is renamed.</summary>
        Public Sub RenameToken(ByVal oldName As String, ByVal newName As String, ByVal source As Object, ByVal part As String, ByVal data As Object)
            OnTokenRenamed(oldName, newName, source, part, data)
        End Sub

        Protected Overridable Sub ReadProperties(ByVal reader As XmlReader)
        End Sub

        Protected Overridable Sub WriteProperties(ByVal writer As XmlWriter)
        End Sub

        Protected Overridable Sub ValidateProperty(ByVal propertyName As String, ByVal collection As IValidationErrorCollection)
        End Sub

        Protected Overridable Sub OnTokenRenamed(ByVal oldName As String, ByVal newName As String, ByVal source As Object, ByVal part As String, ByVal data As Object)
        End Sub

        Protected Sub OnPropertyChanged(ByVal propertyName As String, ByVal oldValue As Object, ByVal newValue As Object)
            If _workflow IsNot Nothing Then _workflow.OnActivityPropertyChanged(New PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' Rewrites the references %(oldName) and %(oldName#code#) in text to newName, and says
        ''' whether any was found.
        ''' </summary>
        Protected Function TryUpdateNameOfTokens(ByVal text As String, ByVal oldName As String, ByVal newName As String, ByVal part As String, ByVal data As Object, ByRef result As String) As Boolean
            result = Regex.Replace(text, "%\(" & Regex.Escape(oldName) & "(?=\)|#)", "%(" & newName.Replace("$", "$$"))
            Return result <> text
        End Function

        Protected Sub NotifyPropertyRefresh(ByVal propertyName As String)
            RaiseEvent PropertyRefreshRequested(propertyName)
        End Sub

        Protected Sub RefreshActivitySummary()
            RaiseEvent SummaryRefreshRequested(Me, EventArgs.Empty)
        End Sub

        Protected Function GetTokenService() As TokenService
            Return New TokenService(_workflow)
        End Function

    End Class

    ''' <summary>
    ''' Writes a property as one XML element of the given name, and reads it back.
    ''' </summary>
    Public NotInheritable Class PropertySerializer
        Public Shared Sub Serialize(Of T)(ByVal value As T, ByVal writer As XmlWriter, ByVal name As String)
            Call New XmlSerializer(GetType(T), New XmlRootAttribute(name)).Serialize(writer, value)
        End Sub

        Public Shared Function Deserialize(Of T)(ByVal reader As XmlReader, ByVal name As String) As T
            reader.MoveToContent()
            Return CType(New XmlSerializer(GetType(T), New XmlRootAttribute(name)).Deserialize(reader), T)
        End Function
    End Class

End Namespace
