Imports JALREFEN.Enumerations

Public Class LanguageTests

    <Fact>
    Public Sub WithoutLanguageFilesTheBuiltInLanguageAnswersWithTheDefaults()
        Using sys As New SystemInformationFake()
            ' With no language files found, only the built-in German language exists.
            Dim lang As New clsLanguage(sys.Instance, "PWLNG", "PWHLPGER.CHM")

            Assert.Equal(1, lang.LanguageCount)
            Assert.Equal("GER", lang.SelectedType)
            Assert.Equal(&H407, lang.SelectedLCID)
            ' The built-in language returns the default text passed in.
            Assert.Equal("Alle Geräte", lang.GetString("ctrlDeviceCatalogue", "AllDevices", "Alle Geräte"))
            ' English (&H409) is not available, so switching fails.
            Assert.False(lang.SetLanguageLcid(&H409, True))
        End Using
    End Sub

    <Fact>
    Public Sub EveryDiagnosisStateHasItsIconAndItsText()
        Using sys As New SystemInformationFake()
            ' Every value of the enum must have a 16-pixel icon, and its text is the value's name.
            DiagnosisInfo.SetLanguage(New clsLanguage(sys.Instance, "PWLNG", "PWHLPGER.CHM"))

            For Each state As QuaneVelEnumProjectNodeDiagnosisState In [Enum].GetValues(GetType(QuaneVelEnumProjectNodeDiagnosisState))
                Assert.Equal(16, DiagnosisInfo.GetIcon(state).Width)
                Assert.Equal(state.ToString, DiagnosisInfo.GetText(state))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub LanguageNamesFilledIntoAComboAfterTheFormWasTranslatedStayListed()
        Using sys As New SystemInformationFake(), frm As New Windows.Forms.Form(), cmb As New Windows.Forms.ComboBox()
            frm.Name = "frmOptions"
            cmb.Name = "cmbLanguage"
            frm.Controls.Add(cmb)
            Dim lang As New clsLanguage(sys.Instance, "PWLNG", "PWHLPGER.CHM")
            Dim helper As New clsControlLanguageHelper(lang, frm, Nothing)

            ' As the options window does: the names go in after the helper, and selecting one updates the texts.
            cmb.Items.Insert(0, lang.Name(0))
            helper.Update()

            ' The built-in language is named "Deutsch".
            Assert.Equal("Deutsch", cmb.Items(0))
        End Using
    End Sub

End Class
