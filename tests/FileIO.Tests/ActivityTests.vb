''' <summary>
''' The runtime activity as the server publishes and runs it.
''' </summary>
Public Class ActivityTests

    <Fact>
    Public Sub RunEndsAtTheLicenceCheck()
        ' GetTempFileName creates an empty file, so the source exists and only the licence check
        ' can stop the run.
        Dim path As String = IO.Path.GetTempFileName()
        Dim proxy As New FileIOActivityProxy()
        proxy.SourceOptions = New SourceOptions With {.SourceFolderAndFilename = path}
        Dim publisher As New HostPublisher()
        proxy.Publish(publisher)
        Dim activity = CType(publisher.Activity, FileIOActivity)

        ' The run still closes normally; the licence failure is reported as the single tracked
        ' error rather than thrown, and the file at path is left in place.
        Assert.Equal(ActivityExecutionStatus.Closed, New ActivityExecutionContext().ExecuteActivity(activity))
        Assert.Equal(New String() {"This activity is not licensed or the evaluation period is over."}, activity.TrackedErrors)
        Assert.True(IO.File.Exists(path))
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub LicensingLibraryIsLoadedFromTheEmbeddedResource()
        ' The resolver is called directly with no sender. The full licensing assembly name yields
        ' an assembly that holds the licence type, and any other name yields Nothing.
        Dim library As Reflection.Assembly = FileIOActivity.CurrentDomain_AssemblyResolve(Nothing, New ResolveEventArgs("LogicNP.CryptoLicensing, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"))
        Assert.NotNull(library.GetType("LogicNP.CryptoLicensing.CryptoLicense"))
        Assert.Null(FileIOActivity.CurrentDomain_AssemblyResolve(Nothing, New ResolveEventArgs("System.Other")))
    End Sub

End Class
