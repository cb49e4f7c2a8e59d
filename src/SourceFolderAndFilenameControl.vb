' Edits a SourceOptions value through one token-enabled textbox holding the source folder and file
' name. Load fills the textbox with _allowEdit off, so its ValueChanged event skips Save. User
' edits call Save, which assigns a new SourceOptions only when it differs from Value. That
' assignment then reloads the textbox through OnValueChanged.
Imports Laserfiche.ComponentModel
Imports Laserfiche.Workflow.ComponentModel

Public Class SourceFolderAndFilenameControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase
    ''' <summary>
    ''' Stays false during Load so the textbox change it makes doesn't call Save.
    ''' </summary>
    Private _allowEdit As Boolean = False


    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            If MyBase.ReadOnly <> value Then
                MyBase.ReadOnly = value

                SourceFolderAndFilenameTextbox.ReadOnly = Me.ReadOnly
            End If
        End Set
    End Property


    ''' <summary>
    ''' Callers need Value to already hold a SourceOptions; the Finally block re-enables edits even
    ''' if loading throws.
    ''' </summary>
    Public Sub Load()
        _allowEdit = False

        SuspendLayout()

        Try
            Dim options As SourceOptions = TryCast(Value, SourceOptions)
            SourceFolderAndFilenameTextbox.Value = options.SourceFolderAndFilename
            SourceFolderAndFilenameTextbox.ShowTokenButton = True
        Finally
            ResumeLayout()
            _allowEdit = True
        End Try
    End Sub


    Public Overrides Sub RefreshContext()
        MyBase.RefreshContext()

        ' The textbox receives the context only when the instance is an IActivityProxyEx.
        If Not Me.Context Is Nothing AndAlso TypeOf (Me.Context.Instance) Is Laserfiche.Workflow.ComponentModel.IActivityProxyEx Then
            SourceFolderAndFilenameTextbox.Context = Context
        End If
    End Sub


    Public Overrides Sub Save()
        Dim oldOptions As SourceOptions = TryCast(Value, SourceOptions)
        Dim newOptions As New SourceOptions()

        newOptions.SourceFolderAndFilename = CType(SourceFolderAndFilenameTextbox.Value, String)

        ' Skipping equal values avoids a needless reload through OnValueChanged.
        If Not oldOptions.Equals(newOptions) Then
            Value = newOptions
        End If
    End Sub


    Protected Overrides Sub OnContextChanged()
        MyBase.OnContextChanged()
        RefreshContext()
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs)
        Load()
        MyBase.OnValueChanged(e)
    End Sub

#Region "Events"
    Private Sub SourceFolderAndFilenameTextbox_ValueChanged(ByVal sender As Object, ByVal e As Laserfiche.ComponentModel.PropertyValueChangedEventArgs) Handles SourceFolderAndFilenameTextbox.ValueChanged
        If _allowEdit Then
            Save()
        End If
    End Sub

#End Region
End Class
