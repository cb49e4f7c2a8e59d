' Stand-in for the workflow host's own plain classes, which the host hands to an activity: the
' workflow, the publisher and the list of validation messages.
Imports Laserfiche.Workflow.Activity.Base

Namespace Laserfiche.Workflow.ComponentModel

    ''' <summary>
    ''' The workflow that the designer gives each activity proxy. It provides the tokens and
    ''' passes property changes and requests to revalidate on to the designer.
    ''' </summary>
    Public Class HostWorkflow
        Implements IWorkflow

        Private ReadOnly _tokens As New List(Of Token)

        Public Event ActivityPropertyChanged As EventHandler(Of PropertyChangedEventArgs) Implements IWorkflow.ActivityPropertyChanged
        ''' <summary>Raised when the designer must validate the workflow's activities again.</summary>
        Public Event ValidationRefreshed As EventHandler

        Public ReadOnly Property Tokens As List(Of Token) Implements IWorkflow.Tokens
            Get
                Return _tokens
            End Get
        End Property

        Public Sub OnActivityPropertyChanged(ByVal e As PropertyChangedEventArgs) Implements IWorkflow.OnActivityPropertyChanged
            RaiseEvent ActivityPropertyChanged(Me, e)
        End Sub

        Public Sub RefreshValidation() Implements IWorkflow.RefreshValidation
            RaiseEvent ValidationRefreshed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' The server's publisher: creates the runtime activity that the proxy's ActivityType names
    ''' and assigns each published value to the runtime property of the same name.
    ''' </summary>
    Public Class HostPublisher
        Implements IWorkflowProxyPublisher

        Public Property Activity As System.Workflow.ComponentModel.Activity

        Public Sub AssignToProperty(ByVal proxy As IActivityProxyEx, ByVal propertyName As String, ByVal value As Object) Implements IWorkflowProxyPublisher.AssignToProperty
            If Activity Is Nothing Then
                Dim activityType As ActivityTypeAttribute = CType(Attribute.GetCustomAttribute(proxy.GetType(), GetType(ActivityTypeAttribute)), ActivityTypeAttribute)
                Activity = CType(Activator.CreateInstance(activityType.ActivityType), System.Workflow.ComponentModel.Activity)
            End If
            Activity.GetType().GetProperty(propertyName).SetValue(Activity, value, Nothing)
        End Sub
    End Class

    Public Class ValidationErrorCollection
        Implements IValidationErrorCollection

        Public ReadOnly Property Errors As New List(Of String)
        Public ReadOnly Property Warnings As New List(Of String)

        Public Sub AddError(ByVal message As String) Implements IValidationErrorCollection.AddError
            Errors.Add(message)
        End Sub

        Public Sub AddWarning(ByVal message As String) Implements IValidationErrorCollection.AddWarning
            Warnings.Add(message)
        End Sub
    End Class

End Namespace
