' Runtime side of the file activity: after checking a CryptoLicensing license, it resolves
' workflow tokens in the source path and target, then deletes, renames, copies or moves one
' Windows file according to ActivityOptions.Mode. Its three properties receive the values the
' designer proxy publishes under the same names. A static constructor hooks assembly resolution so
' the licensing library can be loaded from a resource embedded in this assembly. Any failure,
' including a missing file or folder, is recorded with TrackError, and the activity closes without
' running the base Execute.
Imports LogicNP.CryptoLicensing
Imports System.IO
Imports System.Workflow.ComponentModel
Imports Laserfiche.Custom.Activities
Imports Laserfiche.Project

Namespace FileIO
''' <summary>
''' Executes the core content of a workflow activity.
''' </summary>
Public Class FileIOActivity
    Inherits Laserfiche.Custom.Activities.CustomProfileActivity

    Private _activityOptions As New ActivityOptions
    Private _licenseDialog As Object = Nothing
    Private _sourceOptions As New SourceOptions

    ''' <summary>
    ''' Runs once per application domain, when the type is first used, so later failed loads of the
    ''' licensing library reach the handler below.
    ''' </summary>
    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
    End Sub

    Public Shared Function CurrentDomain_AssemblyResolve(ByVal sender As Object, ByVal args As ResolveEventArgs) As System.Reflection.Assembly
        ' Only requests naming the licensing library are handled, from the first manifest resource
        ' whose name ends in its DLL name. The resource is read into memory and loaded from bytes.
        ' Any other request, or a missing resource, returns Nothing, which leaves the load
        ' unanswered by this handler.
        If args.Name.Contains("LogicNP.CryptoLicensing") Then
            Dim resourceName As String
            For Each resourceName In System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames()
                If resourceName.EndsWith("LogicNP.CryptoLicensing.dll") Then
                    Dim resourceStream As Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
                    Dim assemblyData(CInt(resourceStream.Length)) As Byte
                    resourceStream.Read(assemblyData, 0, assemblyData.Length)
                    Return System.Reflection.Assembly.Load(assemblyData)
                End If
            Next
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' These plain properties do no change tracking; they are set from the published designer
    ''' values before Execute runs.
    ''' </summary>
    Public Property ActivityOptions() As ActivityOptions
        Get
            Return _activityOptions
        End Get
        Set(ByVal value As ActivityOptions)
            _activityOptions = value
        End Set
    End Property

    Public Property LicenseDialog() As Object
        Get
            Return _licenseDialog
        End Get
        Set(ByVal value As Object)
            _licenseDialog = value
        End Set
    End Property

    Public Property SourceOptions() As SourceOptions
        Get
            Return _sourceOptions
        End Get
        Set(ByVal value As SourceOptions)
            _sourceOptions = value
        End Set
    End Property

    ''' <summary>
    ''' Executes the activity. Called by the workflow runtime.
    ''' </summary>
    ''' <param name="executionContext">The context under which to execute the activity.</param>
    ''' <returns>A status of the activity's execution context.</returns>
    Protected Overrides Function Execute(ByVal executionContext As System.Workflow.ComponentModel.ActivityExecutionContext) As System.Workflow.ComponentModel.ActivityExecutionStatus

        ' Using disposes the connection on every path, including the early Return inside the
        ' Catch.
        Using activityContext As ConnectionWrapper = executionContext.OpenConnection90()
            Dim license As CryptoLicense = Nothing
            Try
                license = ActivityLicense.CreateLicense()
                ' An invalid license throws into the Catch before any token is resolved or file
                ' touched.
                If license.Status <> LicenseStatus.Valid Then
                    Throw New Exception("This activity is not licensed or the evaluation period is over.")
                End If

                ' Resolution overwrites the option strings on this instance, and strings without
                ' "%" skip the token service. A Nothing value makes Contains throw, which ends in
                ' the Catch like any other failure.
                If SourceOptions.SourceFolderAndFilename.Contains("%") Then SourceOptions.SourceFolderAndFilename = Me.ResolveTokensInText(executionContext, SourceOptions.SourceFolderAndFilename)
                If ActivityOptions.Target.Contains("%") Then ActivityOptions.Target = Me.ResolveTokensInText(executionContext, ActivityOptions.Target)

                Select Case Me.ActivityOptions.Mode
                    Case ActivityOptions.FileOption.Delete

                        ' Delete acts only on an existing file; a missing file is reported as an
                        ' exception rather than ignored.
                        If System.IO.File.Exists(SourceOptions.SourceFolderAndFilename) Then
                            File.Delete(SourceOptions.SourceFolderAndFilename)
                        Else
                            Throw New Exception(String.Format("File '{0}' does not exist.", SourceOptions.SourceFolderAndFilename))

                        End If


                    Case ActivityOptions.FileOption.Rename
                        ' Example: source "C:\In\a.txt" with Target "sub\b?.txt" gives folder
                        ' "C:\In", and CreateSafeFileName strips "\" and "?" to "subb.txt", so the
                        ' result is "C:\In\subb.txt". The file always stays in its source folder.
                        Dim sourceFolder As String = System.IO.Path.GetDirectoryName(SourceOptions.SourceFolderAndFilename)
                        Dim itemName As String = CreateSafeFileName(ActivityOptions.Target)
                        Dim newName As String = System.IO.Path.Combine(sourceFolder, itemName)
                        If System.IO.File.Exists(SourceOptions.SourceFolderAndFilename) Then
                            ' Overwrite is True, so a file already named like the target is
                            ' replaced; the original is deleted only after the copy succeeds.
                            File.Copy(SourceOptions.SourceFolderAndFilename, newName, True)
                            'Perform the Move (copy+delete)
                            File.Delete(SourceOptions.SourceFolderAndFilename)
                        Else
                            Throw New Exception(String.Format("File '{0}' does not exist.", SourceOptions.SourceFolderAndFilename))

                        End If

                    Case ActivityOptions.FileOption.Copy
                        Dim destinationFolder As String = Me.ActivityOptions.Target
                        ' Only the file name is stripped of invalid characters; the destination
                        ' folder is used as given.
                        Dim itemName As String = CreateSafeFileName(System.IO.Path.GetFileName(SourceOptions.SourceFolderAndFilename))
                        Dim newName As String = ""

                        ' Example: "C:\Out" becomes "C:\Out\", and combining it with "a.txt" gives
                        ' "C:\Out\a.txt".
                        If Not destinationFolder.EndsWith("\") Then destinationFolder = destinationFolder & "\"
                        If System.IO.File.Exists(SourceOptions.SourceFolderAndFilename) Then
                            'if file exists then allow for copy
                            newName = System.IO.Path.Combine(destinationFolder, itemName)
                            ' ValidatePath either returns True or throws, so a missing folder
                            ' without CreateFolder ends in the Catch rather than silently skipping
                            ' the copy.
                            If ValidatePath(destinationFolder, Me.ActivityOptions.CreateFolder) Then
                                ' Overwrite is True, so an existing file of the same name in the
                                ' destination is replaced.
                                File.Copy(SourceOptions.SourceFolderAndFilename, newName, True)

                            End If
                        Else
                            'if file does not exist, throw error.
                            Throw New Exception(String.Format("File '{0}' does not exist.", SourceOptions.SourceFolderAndFilename))

                        End If

                    ' Move follows the Copy steps and then deletes the source; if the copy throws,
                    ' the delete never runs and the source stays in place.
                    Case ActivityOptions.FileOption.Move
                        Dim destinationFolder As String = Me.ActivityOptions.Target
                        Dim itemName As String = CreateSafeFileName(System.IO.Path.GetFileName(SourceOptions.SourceFolderAndFilename))
                        Dim newName As String = ""

                        If Not destinationFolder.EndsWith("\") Then destinationFolder = destinationFolder & "\"


                        If System.IO.File.Exists(SourceOptions.SourceFolderAndFilename) Then
                            'copy file to destination and then delete file in source on success
                            newName = System.IO.Path.Combine(destinationFolder, itemName)
                            If ValidatePath(destinationFolder, Me.ActivityOptions.CreateFolder) Then
                                'perform the copy
                                File.Copy(SourceOptions.SourceFolderAndFilename, newName, True)
                                'perform the Move (copy + delete)
                                File.Delete(SourceOptions.SourceFolderAndFilename)

                            End If
                        Else
                            'if file does not exist, throw error.
                            Throw New Exception(String.Format("File '{0}' does not exist.", SourceOptions.SourceFolderAndFilename))

                        End If

                    Case Else
                        ' Any Mode value other than the four handled above is reported as an
                        ' error, and no file is touched.
                        Throw New Exception("Unable to process mode '" & Me.ActivityOptions.Mode.ToString & "'.")

                End Select

            Catch ex As Exception
                ' TrackError records the failure, and returning Closed here skips MyBase.Execute.
                TrackError(ex)
                Return ActivityExecutionStatus.Closed

            Finally
                ' The license is disposed whether execution succeeded or failed; it stays Nothing
                ' only if CreateLicense itself threw.
                If license IsNot Nothing Then license.Dispose()

            End Try

        End Using

        ' Reached only when the selected operation finished without an exception.
        Return MyBase.Execute(executionContext)

    End Function

    ''' <summary>
    ''' Removes every character the platform forbids in file names, including path separators.
    ''' Example: "a:b?.txt" becomes "ab.txt", and an all-invalid name becomes "".
    ''' </summary>
    Private Function CreateSafeFileName(ByVal fileName As String) As String
        For Each c In Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(c, "")

        Next c

        Return fileName

    End Function

    ''' <summary>
    ''' Returns True when the folder exists or has been created; every other outcome throws. The
    ''' Catch also wraps this method's own exception, so a missing folder with create False surfaces
    ''' as "Error reading folder path. Folder path '...' does not exist."
    ''' </summary>
    Private Function ValidatePath(ByVal path As String, ByVal create As Boolean) As Boolean
        Try
            'check to see if path already exists
            If System.IO.Directory.Exists(path) Then
                'if yes, then allow process to continue and return
                Return True

            Else
                'if not then check to see if path should be created
                If create Then
                    'if yes, then create folder
                    System.IO.Directory.CreateDirectory(path)
                    ' CreateDirectory also creates any missing parent folders on the way to path.
                    Return True

                Else
                    'if not thrown error
                    Throw New Exception("Folder path '" & path & "' does not exist.")

                End If

            End If

        Catch ex As Exception
            ' The prefix depends only on the create flag, and the underlying message is kept after
            ' it.
            If create Then
                'If attempting to create folder, then throw error message
                Throw New Exception("Error creating folder path. " & ex.Message)

            Else
                'If attempting to test existing folder, then throw error message
                Throw New Exception("Error reading folder path. " & ex.Message)

            End If

        End Try

    End Function

End Class
End Namespace
