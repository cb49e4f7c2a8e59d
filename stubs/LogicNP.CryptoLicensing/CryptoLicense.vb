' Stand-in for the licensing library LogicNP.CryptoLicensing, which can't be had here. It reads
' the licence code that is kept for an activity, but it holds no key to verify one, so no licence
' is ever Valid.
Namespace LogicNP.CryptoLicensing

    Public Enum LicenseStatus
        NotFound
        InvalidSignature
        Valid
    End Enum

    Public Class CryptoLicense
        Implements IDisposable

        Private _licenseCode As String

        ''' <summary>
        ''' Reads the licence code stored in the file, when there is one.
        ''' </summary>
        Public Sub Load(ByVal path As String)
            If IO.File.Exists(path) Then _licenseCode = IO.File.ReadAllText(path).Trim()
        End Sub

        Public ReadOnly Property Status As LicenseStatus
            Get
                If String.IsNullOrEmpty(_licenseCode) Then Return LicenseStatus.NotFound
                ' Without a key no signature can be verified.
                Return LicenseStatus.InvalidSignature
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            _licenseCode = Nothing
        End Sub

    End Class

End Namespace
