Public Class SmokeTests
    <Fact>
    Public Sub Runs()
        Dim proxy As New FileIOActivityProxy()
        Assert.Equal(3, proxy.GetPropertyNames().Count)
        Dim c As New LicenseControl()
        c.Context = New EditPanelContext(proxy)
        Assert.Contains("not licensed", c.Controls("StatusLabel").Text)
    End Sub
End Class
