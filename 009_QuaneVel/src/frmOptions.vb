' Shows a modal options dialog that loads program parameters into checkboxes, start-mode radio
' buttons, a language list and a timeout spinner, and writes values back only when OK is clicked
' and they differ. FactoryShowDialog creates the form, records the current language, shows the
' dialog, then reads m_Cancel. m_Cancel stays True unless btOk_Click changed at least one
' parameter. Picking a language previews it at once. If the dialog is cancelled or nothing
' changed, the stored language is re-applied. If it is accepted and validated with a new language,
' UpdateLanguage runs.
Imports System
Imports System.Resources
Imports PWUtil5
Imports System.Windows.Forms


Namespace QuaneVel
Partial Public Class frmOptions
    Inherits PWUtil5.frmBaseForm

    ''' <summary>
    ''' Starts True, so closing by Cancel or the window's close box counts as cancelled. Only
    ''' btOk_Click clears it, and only when some control value differs from its stored parameter.
    ''' </summary>
    Private m_Cancel As Boolean = True
    Private m_Language As PWUtil5.clsControlLanguageHelper

    Public Shared Function FactoryShowDialog(Optional ByVal parent As System.Windows.Forms.IWin32Window = Nothing) As Boolean

        FactoryShowDialog = False

        ' With no owner given, the main form becomes the dialog's owner.
        If parent Is Nothing Then parent = modGlobalVariables.MainForm

        Using frm As New frmOptions

            ' Captured before the dialog opens because btOk_Click overwrites
            ' ProgramParameterLanguage.Value. Comparing afterwards is the only way to tell that
            ' the language changed.
            Dim OldLanguage As Integer = CInt(ProgramParameterLanguage.Value)

            Call frm.ShowDialog(parent)

            FactoryShowDialog = Not frm.m_Cancel

            ' Runs on Cancel and also on OK with no changes. The combo may have switched the UI
            ' language as a preview, and re-applying the stored value undoes it. On OK, the result
            ' becomes whatever ValidateProgamParameterUpdate returns, so failed validation also
            ' yields False.
            If FactoryShowDialog = False Then
                MainLanguage.SetLanguage(ProgramParameterLanguage.Value, False) 'Restore language
            Else
                'User has clicked OK. Make changes
                FactoryShowDialog = PWPO.ValidateProgamParameterUpdate()
            End If
            ' For example, with an old index of 0, a new index of 1 and validation passing,
            ' UpdateLanguage is called. If validation failed, it is skipped.
            If FactoryShowDialog And OldLanguage <> ProgramParameterLanguage.Value Then
                CType(ProgramParameterLanguage, clsProgramParameterLanguage).UpdateLanguage()
            End If

        End Using

    End Function
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' The form font is taken from the system menu font, forced to regular style.
        Me.Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)
    End Sub
    Private Sub btCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub
    Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOK.Click
        Dim tmp As Boolean
        Dim C As Integer
        Dim ProjectReload As Boolean = False
        Dim ShowStartupWizard As Boolean = False

        ' Three radio buttons map onto two flags. rdProgramStart1 leaves both False.
        If rdProgramStart2.Checked Then 'letztes Projekt öffnen
            ProjectReload = True
        ElseIf rdProgramStart3.Checked Then 'Wizard anzeigen
            ShowStartupWizard = True
        End If
        If ProgramParameterProjectReload.Value <> ProjectReload Then
            Me.m_Cancel = False
            ProgramParameterProjectReload.Value = ProjectReload
        End If
        If ProgramParameterShowStartupWizard.Value <> ShowStartupWizard Then
            Me.m_Cancel = False
            ProgramParameterShowStartupWizard.Value = ShowStartupWizard
        End If

        ' GetCheckbox yields 1 or 0 here. Times -1 gives -1 or 0, which CBool turns into True or
        ' False.
        tmp = CBool(clsCheckbox.GetCheckbox(chkSingleInstance, 1, 0) * -1)
        If (ProgramParameterSingleInstance.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterSingleInstance.Value = tmp
        End If
        '
        tmp = CBool(clsCheckbox.GetCheckbox(chkMemoryManagement, 1, 0) * -1)
        If (ProgramParameterMemoryManagement.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterMemoryManagement.Value = tmp
        End If
        '
        tmp = CBool(clsCheckbox.GetCheckbox(chkReloadProjectLayout, 1, 0) * -1)
        If (ProgramParameterReloadProjectLayout.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterReloadProjectLayout.Value = tmp
        End If
        tmp = CBool(clsCheckbox.GetCheckbox(chkProjectAutoconnect, 1, 0) * -1)
        If (ProgramParameterProjectAutoconnect.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterProjectAutoconnect.Value = tmp
        End If
        tmp = CBool(clsCheckbox.GetCheckbox(chkMaximizeParWindows, 1, 0) * -1)
        If (ProgramParameterOpenDTMWindowMaximized.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterOpenDTMWindowMaximized.Value = tmp
        End If
        tmp = CBool(clsCheckbox.GetCheckbox(chkShowDtmErrors, 1, 0) * -1)
        If (ProgramParameterShowDTMErrorMessages.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterShowDTMErrorMessages.Value = tmp
        End If

        ' The selected index is stored as the language number. OnLoad inserts names in
        ' MainLanguage.Name index order, so the two match.
        C = cmbLanguage.SelectedIndex
        If (ProgramParameterLanguage.Value <> C) Then
            ProgramParameterLanguage.Value = C
            Me.m_Cancel = False
        End If
        ' The spinner shows seconds while the parameter holds milliseconds, so 5 in the spinner is
        ' stored as 5000.
        If (ProgramParameterDiagnosisScan.Value <> numericUpDownTimeout.Value * 1000) Then
            Me.m_Cancel = False
            ProgramParameterDiagnosisScan.Value = CInt(numericUpDownTimeout.Value) * 1000
        End If
        tmp = CBool(clsCheckbox.GetCheckbox(chkShowProgressWindow, 1, 0) * -1)
        If (ProgramParameterShowProgressWindow.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterShowProgressWindow.Value = tmp
        End If
        tmp = CBool(clsCheckbox.GetCheckbox(chkDeviceCatalogScan, 1, 0) * -1)
        If (ProgramParameterUseExternalCatalogScanner.Value <> tmp) Then
            Me.m_Cancel = False
            ProgramParameterUseExternalCatalogScanner.Value = tmp

            ' Only this option shows a restart notice, passing the checkbox caption as a message
            ' argument. The answer is not used.
            modMessage.ShowMessage(MSG_OPTION_AVAILABLE_AFTER_RESTART, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION Or _
                    JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_OKCANCEL, 0, Me.chkDeviceCatalogScan.Text)
        End If

        ' Nothing is saved unless at least one parameter differed.
        If m_Cancel = False Then
            SaveProgOptions()
        End If

        Me.Close()
    End Sub

    Private Sub cmbLanguage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbLanguage.SelectedIndexChanged
        ' Previews the chosen language immediately, and m_Language.Update re-applies texts to the
        ' form. Setting SelectedIndex in OnLoad also fires this handler.
        MainLanguage.SetLanguage(cmbLanguage.SelectedIndex, False)
        Me.m_Language.Update()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            PWDebug.TraceIn()

            ' This must be created before SelectedIndex is set below, because that triggers the
            ' handler that calls m_Language.Update.
            Me.m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)

            lblBoxTimeoutText.BackColor = Me.BackColor
            ' Converts milliseconds to seconds, so 3000 becomes 3.
            numericUpDownTimeout.Value = ProgramParameterDiagnosisScan.Value / 1000

            Dim Count As Short = 0

            ' Language names are read at increasing indexes until Name returns an empty string.
            Dim tmp As String = MainLanguage.Name(Count)
            Do While tmp <> ""
                cmbLanguage.Items.Insert(Count, tmp)
                Count = CShort(Count + 1)
                tmp = MainLanguage.Name(Count)
            Loop

            cmbLanguage.SelectedIndex = CInt(ProgramParameterLanguage.Value)

            ' A True Boolean converts to -1S, and times -1S gives 1, which means checked. False
            ' gives 0.
            clsCheckbox.SetCheckbox(chkMemoryManagement, CShort(ProgramParameterMemoryManagement.Value) * -1S)

            ' If both flags are set, reloading the last project wins over the wizard.
            If CBool(ProgramParameterProjectReload.Value) Then
                rdProgramStart2.Checked = True
            ElseIf CBool(ProgramParameterShowStartupWizard.Value) Then
                rdProgramStart3.Checked = True
            Else
                rdProgramStart1.Checked = True
            End If

            clsCheckbox.SetCheckbox(chkSingleInstance, CShort(ProgramParameterSingleInstance.Value) * -1S)
            clsCheckbox.SetCheckbox(chkReloadProjectLayout, CShort(ProgramParameterReloadProjectLayout.Value) * -1S)
            clsCheckbox.SetCheckbox(chkProjectAutoconnect, CShort(ProgramParameterProjectAutoconnect.Value) * -1S)
            clsCheckbox.SetCheckbox(chkMaximizeParWindows, CShort(ProgramParameterOpenDTMWindowMaximized.Value) * -1S)
            clsCheckbox.SetCheckbox(chkShowDtmErrors, CShort(ProgramParameterShowDTMErrorMessages.Value) * -1S)
            clsCheckbox.SetCheckbox(chkShowProgressWindow, CShort(ProgramParameterShowProgressWindow.Value) * -1S)

            clsCheckbox.SetCheckbox(chkDeviceCatalogScan, CShort(ProgramParameterUseExternalCatalogScanner.Value) * -1S)

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            ' Any exception while filling controls is shown, and loading still continues to
            ' MyBase.OnLoad.
            PWDebug.ShowException(ex)
        End Try
        MyBase.OnLoad(e)
    End Sub

End Class
End Namespace
