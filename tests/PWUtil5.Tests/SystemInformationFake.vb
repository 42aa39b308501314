Imports JALREFEN.Interfaces

''' <summary>
''' The frame's system information for tests: an empty installation folder and a registry path of
''' its own below HKEY_CURRENT_USER, removed again by Dispose.
''' </summary>
Public Class SystemInformationFake
    Implements IDisposable

    Public ReadOnly Folder As String
    Public ReadOnly RegistryPath As String
    Public ReadOnly Fake As InterfaceFake

    Public Sub New()
        ' The "N" format gives 32 hex digits without hyphens, so the folder and the registry path
        ' are unique to each instance and tests running side by side don't share them.
        Dim id As String = Guid.NewGuid().ToString("N")
        ' The folder path ends with a directory separator, so the faked Path value does too.
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "pwtest" & id) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(Folder)
        ' The trailing backslash is part of what the fake returns; Dispose trims it before
        ' deleting the key.
        RegistryPath = "Software\QuaneVelTests\" & id & "\"
        ' Both registry path properties return the same path.
        Fake = New InterfaceFake(GetType(IQuaneVelSystemInformation)) _
            .Returns("Path", Folder) _
            .Returns("CurrentUserRegistryPath", RegistryPath) _
            .Returns("LocalMachineRegistryPath", RegistryPath)
    End Sub

    Public ReadOnly Property Instance As IQuaneVelSystemInformation
        Get
            Return Fake.Instance(Of IQuaneVelSystemInformation)()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' False means no exception if the key was never created; the empty Catch also lets the
            ' folder removal run if the key deletion fails.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(RegistryPath.TrimEnd("\"c), False)
        Catch
        End Try
        Try
            IO.Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub

End Class
