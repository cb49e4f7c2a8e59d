Imports LogicNP.CryptoLicensing

''' <summary>
''' Editor of the LicenseDialog property: shows whether the activity is licensed.
''' </summary>
Public Class LicenseControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    ''' <summary>
    ''' The licensing library may be deployed only as a resource of this assembly. FileIOActivity's
    ''' type initializer attaches the handler that loads it, so it has to run before a licence is read.
    ''' </summary>
    Shared Sub New()
        System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(FileIO.FileIOActivity).TypeHandle)
    End Sub


    Public Overrides Sub RefreshContext()
        MyBase.RefreshContext()

        Using license As CryptoLicense = ActivityLicense.CreateLicense()
            If license.Status = LicenseStatus.Valid Then
                StatusLabel.Text = "This activity is licensed."
            Else
                StatusLabel.Text = "This activity is not licensed (" & license.Status.ToString() & ")."
            End If
        End Using
    End Sub

    Protected Overrides Sub OnContextChanged()
        MyBase.OnContextChanged()
        RefreshContext()
    End Sub

End Class
