Imports LogicNP.CryptoLicensing

''' <summary>
''' Creates the licence of this activity, which FileIOActivity checks on every run and
''' LicenseControl shows. The licence is kept in FileIO.lic beside this assembly.
''' </summary>
Public Class ActivityLicense

    Public Shared Function CreateLicense() As CryptoLicense
        Dim license As New CryptoLicense()
        license.Load(System.IO.Path.ChangeExtension(GetType(ActivityLicense).Assembly.Location, ".lic"))
        Return license
    End Function

End Class
