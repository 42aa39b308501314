Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports Microsoft.Win32
Imports QuaneVel

''' <summary>
''' The start-up wizard of a start that opens no document, and the device connection of the
''' Device menu with what follows it in the main window.
''' </summary>
<Collection("Frame")>
Public Class WizardAndConnectJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    <Fact>
    Public Sub WithTheWizardOptionAStartWithoutProjectShowsTheWizardAndThenFinishesItsStart()
        ' The option as Extras > Optionen "Wizard anzeigen" keeps it, written while the frame is
        ' ended (it saves its options at the end).
        m_Frame.Stop()
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(clsFrameFixture.CREGPATH & "\Settings")
            key.SetValue("ShowStartupWizard", "YES")
        End Using
        m_Frame.Start("")

        Dim finished As Boolean = False
        modFrameJobs.Modal(Of frmStartup)(m_Frame, Sub()
                                                   End Sub,
                                          Sub(frm) m_Frame.OnGui(Sub()
                                                                     AddHandler modGlobalVariables.PWPO.InitialiseFinishedEvent, Sub(sender As Object, e As QuaneVelEventBaseArgs) finished = True
                                                                     ' "Wizard beim Programmstart anzeigen" off, then Schließen
                                                                     frm.chkStartupWizard.Checked = False
                                                                     frm.btCancel.PerformClick()
                                                                 End Sub))
        m_Frame.WaitFor(Function() finished)
        Assert.False(CBool(modGlobalVariables.ProgramParameterShowStartupWizard.Value))
    End Sub

    Private Function DeviceStatesMenu() As ToolStripMenuItem
        Return modGlobalVariables.MainForm.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = "&Projekt").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "&Get device states for complete project")
    End Function

    <Fact>
    Public Sub ConnectAndDisconnectLogNoErrorAndSwitchTheProjectsDeviceStatesMenu()
        m_Frame.NewPlant()
        SelectInProjectTree(m_Frame, "FT101")
        Dim errorcount As Integer = Errors.Length

        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "&Verbindung aufbauen"))
        m_Frame.WaitFor(Function() DeviceStatesMenu.Enabled)
        Assert.Equal(errorcount, Errors.Length)

        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Verbindung &trennen"))
        m_Frame.WaitFor(Function() Not DeviceStatesMenu.Enabled)
        Assert.Equal(errorcount, Errors.Length)
    End Sub

End Class
