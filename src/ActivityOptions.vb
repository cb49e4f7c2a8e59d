''' <summary>
''' What the activity does with the source file, and the target of a rename, copy or move.
''' Compared by value, so the editor and the proxy replace it only when an option differs.
''' </summary>
Public Class ActivityOptions

    Public Enum FileOption
        Delete
        Rename
        Copy
        Move
    End Enum

    Private _mode As FileOption = FileOption.Delete
    Private _target As String = ""
    Private _createFolder As Boolean = False

    Public Property Mode() As FileOption
        Get
            Return _mode
        End Get
        Set(ByVal value As FileOption)
            _mode = value
        End Set
    End Property

    ''' <summary>
    ''' The new file name for Rename, the destination folder for Copy and Move.
    ''' </summary>
    Public Property Target() As String
        Get
            Return _target
        End Get
        Set(ByVal value As String)
            _target = value
        End Set
    End Property

    ''' <summary>
    ''' Whether Copy and Move create a destination folder that does not exist.
    ''' </summary>
    Public Property CreateFolder() As Boolean
        Get
            Return _createFolder
        End Get
        Set(ByVal value As Boolean)
            _createFolder = value
        End Set
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As ActivityOptions = TryCast(obj, ActivityOptions)
        Return other IsNot Nothing AndAlso other.Mode = Mode AndAlso other.Target = Target AndAlso other.CreateFolder = CreateFolder
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Mode.GetHashCode() Xor If(Target, "").GetHashCode() Xor CreateFolder.GetHashCode()
    End Function

End Class
