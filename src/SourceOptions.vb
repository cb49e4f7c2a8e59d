''' <summary>
''' The file that the activity works on. Compared by value, so the editor and the proxy replace it
''' only when the path differs.
''' </summary>
Public Class SourceOptions
    Private _sourceFolderAndFilename As String = ""

    Public Property SourceFolderAndFilename() As String
        Get
            Return _sourceFolderAndFilename
        End Get
        Set(ByVal value As String)
            _sourceFolderAndFilename = value
        End Set
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim other As SourceOptions = TryCast(obj, SourceOptions)
        Return other IsNot Nothing AndAlso other.SourceFolderAndFilename = SourceFolderAndFilename
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return If(SourceFolderAndFilename, "").GetHashCode()
    End Function

End Class
