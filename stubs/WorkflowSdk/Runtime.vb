' Stand-in for the few Windows Workflow types that the activity names (Mono's
' System.Workflow.ComponentModel is empty) and for the workflow server's SDK
' (Laserfiche.Custom.Activities, Laserfiche.Project), which can't be had here.
Imports System.Workflow.ComponentModel

Namespace System.Workflow.ComponentModel

    Public Enum ActivityExecutionStatus
        Closed
    End Enum

    Public Class Activity
        ''' <summary>Runs the activity; one with nothing to do is done at once.</summary>
        Protected Friend Overridable Function Execute(ByVal executionContext As ActivityExecutionContext) As ActivityExecutionStatus
            Return ActivityExecutionStatus.Closed
        End Function
    End Class

    Public Class ActivityExecutionContext
        ''' <summary>Runs the activity in this context, as the workflow runtime does.</summary>
        Public Function ExecuteActivity(ByVal activity As Activity) As ActivityExecutionStatus
            Return activity.Execute(Me)
        End Function
    End Class

End Namespace

Namespace Laserfiche.Project

    ''' <summary>
    ''' Stands for the repository connection that a running activity opens; the file activity
    ''' does not use the repository, so it holds nothing.
    ''' </summary>
    Public Class ConnectionWrapper
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities

    Public Module ActivityExecutionContextExtensions
        <Runtime.CompilerServices.Extension()>
        Public Function OpenConnection90(ByVal executionContext As ActivityExecutionContext) As Laserfiche.Project.ConnectionWrapper
            Return New Laserfiche.Project.ConnectionWrapper()
        End Function
    End Module

    ''' <summary>
    ''' Base of a runtime activity: it resolves token references and keeps the errors it tracks
    ''' where the server can read them.
    ''' </summary>
    Public Class CustomProfileActivity
        Inherits Activity

        Public ReadOnly Property TrackedErrors As New List(Of String)
        ''' <summary>The values of the workflow instance's tokens, by name.</summary>
        Public ReadOnly Property TokenValues As New Dictionary(Of String, String)

        Protected Sub TrackError(ByVal ex As Exception)
            TrackedErrors.Add(ex.Message)
        End Sub

        ''' <summary>
        ''' Replaces each %(Name) or %(Name#code#) in text with the token's value; an unknown
        ''' token becomes empty.
        ''' </summary>
        Protected Function ResolveTokensInText(ByVal executionContext As ActivityExecutionContext, ByVal text As String) As String
            Return Regex.Replace(text, "%\(([^)#]+)(#[^#)]*#)?\)", Function(m) If(TokenValues.ContainsKey(m.Groups(1).Value), TokenValues(m.Groups(1).Value), ""))
        End Function
    End Class

End Namespace
