Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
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
        ' Questions in this class are answered No.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    <Fact>
    Public Sub WithTheWizardOptionAStartWithoutProjectShowsTheWizardAndThenFinishesItsStart()
        ' Extras > Optionen, Programmstart "Wizard anzeigen"
        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   ' rdProgramStart3 is the option that shows the
                                                                   ' wizard at start.
                                                                   frm.rdProgramStart3.Checked = True
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
        ' The restart opens no document, so it brings up frmStartup by itself. That is why the
        ' Modal below gets an empty action.
        m_Frame.Restart("")

        Dim finished As Boolean = False
        modFrameJobs.Modal(Of frmStartup)(m_Frame, Sub()
                                                   End Sub,
                                          Sub(frm) m_Frame.OnGui(Sub()
                                                                     ' The handler is attached before the wizard closes,
                                                                     ' so InitialiseFinishedEvent cannot be raised before
                                                                     ' anything listens for it.
                                                                     AddHandler modGlobalVariables.PWPO.InitialiseFinishedEvent, Sub(sender As Object, e As QuaneVelEventBaseArgs) finished = True
                                                                     ' "Wizard beim Programmstart anzeigen" off, then Schließen
                                                                     frm.chkStartupWizard.Checked = False
                                                                     frm.btCancel.PerformClick()
                                                                 End Sub))
        ' The start finishes only after the wizard has been closed.
        m_Frame.WaitFor(Function() finished)

        ' The wizard's check box is kept at the end only; the options store "leeres Projekt öffnen"
        ' now, so that later starts show no wizard.
        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   ' The wizard option is no longer set because the
                                                                   ' wizard's unchecked box changed it. Setting
                                                                   ' rdProgramStart1 and pressing OK stores the plain
                                                                   ' start for later tests.
                                                                   Assert.False(frm.rdProgramStart3.Checked)
                                                                   frm.rdProgramStart1.Checked = True
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
    End Sub

    Private Function DeviceStatesMenu() As ToolStripMenuItem
        ' Looks the item up by its text under &Projekt. First throws if either menu item is
        ' missing.
        Return modGlobalVariables.MainForm.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = "&Projekt").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "&Get device states for complete project")
    End Function

    <Fact>
    Public Sub ConnectAndDisconnectLogNoErrorAndSwitchTheProjectsDeviceStatesMenu()
        m_Frame.NewPlant()
        SelectInProjectTree(m_Frame, "FT101")
        ' The error count is taken before connecting, so only errors added by connecting or
        ' disconnecting would change it.
        Dim errorcount As Integer = Errors.Length

        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "&Verbindung aufbauen"))
        ' Connecting enables the menu for the whole project's device states, and disconnecting
        ' disables it again. Each wait checks the state from its own side.
        m_Frame.WaitFor(Function() DeviceStatesMenu.Enabled)
        Assert.Equal(errorcount, Errors.Length)

        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Verbindung &trennen"))
        m_Frame.WaitFor(Function() Not DeviceStatesMenu.Enabled)
        Assert.Equal(errorcount, Errors.Length)
    End Sub

End Class
