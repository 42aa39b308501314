Imports JALREFEN.Enumerations

Public Class LanguageTests

    <Fact>
    Public Sub WithoutLanguageFilesTheBuiltInLanguageAnswersWithTheDefaults()
        Using sys As New SystemInformationFake()
            Dim lang As New clsLanguage(sys.Instance, "PWLNG", "PWHLPGER.CHM")

            Assert.Equal(1, lang.LanguageCount)
            Assert.Equal("GER", lang.SelectedType)
            Assert.Equal(&H407, lang.SelectedLCID)
            Assert.Equal("Alle Geräte", lang.GetString("ctrlDeviceCatalogue", "AllDevices", "Alle Geräte"))
            Assert.False(lang.SetLanguageLcid(&H409, True))
        End Using
    End Sub

    <Fact>
    Public Sub EveryDiagnosisStateHasItsIconAndItsText()
        Using sys As New SystemInformationFake()
            DiagnosisInfo.SetLanguage(New clsLanguage(sys.Instance, "PWLNG", "PWHLPGER.CHM"))

            For Each state As QuaneVelEnumProjectNodeDiagnosisState In [Enum].GetValues(GetType(QuaneVelEnumProjectNodeDiagnosisState))
                Assert.Equal(16, DiagnosisInfo.GetIcon(state).Width)
                Assert.Equal(state.ToString, DiagnosisInfo.GetText(state))
            Next
        End Using
    End Sub

End Class
