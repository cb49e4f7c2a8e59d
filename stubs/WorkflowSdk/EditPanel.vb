' Stand-in for the workflow designer's property editors (the Laserfiche.ComponentModel,
' Laserfiche.UI.EditPanel and Laserfiche.Custom.Activities.UI namespaces), which can't be had
' here: the base of an editor panel and the text field editor.
Imports Laserfiche.ComponentModel
Imports Laserfiche.UI.EditPanel

Namespace Laserfiche.ComponentModel

    Public Class PropertyValueChangedEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace Laserfiche.UI.EditPanel

    ''' <summary>
    ''' What the designer hands an editor: the object whose property it edits.
    ''' </summary>
    Public Class EditPanelContext
        Public Sub New(ByVal instance As Object)
            Me.Instance = instance
        End Sub

        Public ReadOnly Property Instance As Object
    End Class

    ''' <summary>
    ''' Base of a property editor. The designer sets Context and Value, and hears of an edited
    ''' value through ValueChanged.
    ''' </summary>
    Public Class EditPanelControlBase
        Inherits UserControl

        Private _context As EditPanelContext
        Private _value As Object

        Public Event ValueChanged As EventHandler(Of PropertyValueChangedEventArgs)

        Public Property Context As EditPanelContext
            Get
                Return _context
            End Get
            Set(ByVal value As EditPanelContext)
                _context = value
                OnContextChanged()
            End Set
        End Property

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
                OnValueChanged(New PropertyValueChangedEventArgs())
            End Set
        End Property

        Public Overridable Property [ReadOnly] As Boolean

        Public Overridable Sub RefreshContext()
        End Sub

        Public Overridable Sub Save()
        End Sub

        Protected Overridable Sub OnContextChanged()
        End Sub

        Protected Overridable Sub OnValueChanged(ByVal e As PropertyValueChangedEventArgs)
            RaiseEvent ValueChanged(Me, e)
        End Sub
    End Class

End Namespace

Namespace Laserfiche.Custom.Activities.UI

    ''' <summary>
    ''' A text field editor: the text typed into it becomes its Value.
    ''' </summary>
    Public Class TextboxEditControl
        Inherits EditPanelControlBase

        Private WithEvents InnerTextBox As New TextBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            Controls.Add(InnerTextBox)
        End Sub

        Public Property IsValid As Boolean
        Public Property Provider As Object
        Public Property RightToLeftLayout As Boolean
        Public Property ShowTokenButton As Boolean
        Public Property SupportsGoToDefinition As Boolean
        Public Property Theme As Object
        Public Property TypeConverter As Object
        Public Property UITypeEditor As Object
        Public Property ValidationMessage As String

        Public Property MaxLength As Integer
            Get
                Return InnerTextBox.MaxLength
            End Get
            Set(ByVal value As Integer)
                InnerTextBox.MaxLength = value
            End Set
        End Property

        Public Overrides Property [ReadOnly] As Boolean
            Get
                Return MyBase.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                MyBase.ReadOnly = value
                InnerTextBox.ReadOnly = value
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(ByVal e As PropertyValueChangedEventArgs)
            ' Text that is already shown is left alone, and so is the caret in it.
            If InnerTextBox.Text <> CStr(Value) Then InnerTextBox.Text = CStr(Value)
            MyBase.OnValueChanged(e)
        End Sub

        Private Sub InnerTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InnerTextBox.TextChanged
            If Not Object.Equals(Value, InnerTextBox.Text) Then Value = InnerTextBox.Text
        End Sub
    End Class

End Namespace
