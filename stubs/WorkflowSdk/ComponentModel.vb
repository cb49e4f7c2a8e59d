' Stand-in for the workflow host's SDK (Laserfiche.Workflow.ComponentModel), which can't be had
' here: the interfaces and plain types through which the designer and an activity proxy talk.
Namespace Laserfiche.Workflow.ComponentModel

    ''' <summary>
    ''' The workflow that the designer hands to each activity proxy.
    ''' </summary>
    Public Interface IWorkflow
        Event ActivityPropertyChanged As EventHandler(Of PropertyChangedEventArgs)
        ''' <summary>The tokens that the workflow provides to its activities.</summary>
        ReadOnly Property Tokens As List(Of Token)
        Sub OnActivityPropertyChanged(ByVal e As PropertyChangedEventArgs)
        Sub RefreshValidation()
    End Interface

    Public Interface IActivityProxyEx
    End Interface

    Public Interface ICompositeActivityProxyEx
        Inherits IActivityProxyEx
    End Interface

    ''' <summary>
    ''' Implemented by a proxy that wants to hear of changes to the workflow around it.
    ''' </summary>
    Public Interface IWorkflowNotifyTarget
        Sub OnActivityAdded(ByVal workflow As IWorkflow, ByVal activity As IActivityProxyEx)
        Sub OnActivityMoved(ByVal workflow As IWorkflow, ByVal activity As IActivityProxyEx, ByVal previousParent As ICompositeActivityProxyEx, ByVal previousIndex As Integer)
        Sub OnActivityRemoved(ByVal workflow As IWorkflow, ByVal activity As IActivityProxyEx, ByVal previousParent As ICompositeActivityProxyEx, ByVal previousIndex As Integer)
        Sub OnActivityCopied(ByVal workflow As IWorkflow, ByVal source As IActivityProxyEx, ByVal copy As IActivityProxyEx)
        Sub OnActivityUpdated(ByVal workflow As IWorkflow, ByVal activity As IActivityProxyEx, ByVal reason As String)
    End Interface

    Public Interface IWorkflowProxyPublisher
        Sub AssignToProperty(ByVal activity As IActivityProxyEx, ByVal propertyName As String, ByVal value As Object)
    End Interface

    Public Interface IValidationErrorCollection
        Sub AddError(ByVal message As String)
        Sub AddWarning(ByVal message As String)
    End Interface

    Public Class PropertyChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Public ReadOnly Property PropertyName As String
    End Class

    Public Class Token
        Public Sub New(ByVal fullName As String)
            Me.FullName = fullName
        End Sub

        Public ReadOnly Property FullName As String
    End Class

    ''' <summary>
    ''' Finds the tokens available to an activity: here, all that its workflow provides.
    ''' </summary>
    Public Class TokenService
        Private ReadOnly _workflow As IWorkflow

        Public Sub New(ByVal workflow As IWorkflow)
            _workflow = workflow
        End Sub

        Public Function RetrieveTokenDataFromContextActivity(ByVal activity As IActivityProxyEx) As TokenData
            If _workflow Is Nothing Then Return New TokenData(New List(Of Token))
            Return New TokenData(_workflow.Tokens)
        End Function
    End Class

    Public Class TokenData
        Private ReadOnly _tokens As List(Of Token)

        Public Sub New(ByVal tokens As IEnumerable(Of Token))
            _tokens = New List(Of Token)(tokens)
        End Sub

        Public Function GetAllTokens() As List(Of Token)
            Return _tokens
        End Function
    End Class

End Namespace
