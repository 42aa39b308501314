Imports Microsoft.Win32

''' <summary>
''' The frame keeps its settings and add-in entries in the registry (Mono's registry here).
''' </summary>
Public Class RegistryTests

    <Fact>
    Public Sub SettingsSavedForTheUserAreReadBackAndMissingOnesGiveTheDefault()
        Using sys As New SystemInformationFake()
            ' Each SystemInformationFake supplies the registry path under which these tests write.
            Assert.True(clsRegistry.SaveSettingExt(sys.RegistryPath, "Settings\Catalog", "TreeViewWidth", "240"))

            Assert.Equal("240", clsRegistry.GetSettingExt(sys.RegistryPath, "Settings\Catalog", "TreeViewWidth", "100"))
            ' A missing value gives the default passed in.
            Assert.Equal("100", clsRegistry.GetSettingExt(sys.RegistryPath, "Settings\Catalog", "Missing", "100"))
            Assert.True(clsRegistry.DeleteSettingExt(sys.RegistryPath, "Settings\Catalog", "TreeViewWidth"))
            ' After the delete, the default comes back.
            Assert.Equal("100", clsRegistry.GetSettingExt(sys.RegistryPath, "Settings\Catalog", "TreeViewWidth", "100"))
        End Using
    End Sub

    <Fact>
    Public Sub SectionsAreEnumeratedAndAMissingSectionGivesNothing()
        Using sys As New SystemInformationFake()
            ' Creates the sections CATALOGUE and PRINT under PWADDIN.
            clsRegistry.SetRegValue(Registry.CurrentUser, sys.RegistryPath & "PWADDIN", "CATALOGUE", "OBJECT", "clsAddin")
            clsRegistry.SetRegValue(Registry.CurrentUser, sys.RegistryPath & "PWADDIN", "PRINT", "OBJECT", "clsPrint")

            Dim sections As Collection = clsRegistry.EnumerateSections(Registry.CurrentUser, sys.RegistryPath & "PWADDIN")

            ' Mono's registry hands back key names in lower case; the registry ignores case anyway.
            Assert.Equal({"CATALOGUE", "PRINT"}, sections.Cast(Of String)().Select(Function(s) s.ToUpper()).OrderBy(Function(s) s).ToArray())
            ' A missing key gives Nothing, not an empty collection.
            Assert.Null(clsRegistry.EnumerateSections(Registry.CurrentUser, sys.RegistryPath & "NOTTHERE"))
        End Using
    End Sub

End Class
