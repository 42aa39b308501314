Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports Microsoft.Win32
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The device windows of the FDT device-object add-in PWDO_FDT, loaded by the frame from its settings as in the start
''' command, with the stand-in FDT 1.2 and FDT 2 DTMs installed for the test.
''' </summary>
<Collection("Frame")>
Public Class FdtDeviceWindowJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
    End Sub

    Private Function AddDevice(ByVal parent As IQuaneVelProjectNode, ByVal name As String, ByVal tagname As String) As IQuaneVelProjectNode
        Return m_Frame.OnGui(Function()
                                 Dim kernel As IQuaneVelKernel = modGlobalVariables.SOLRIREL
                                 Dim id As String = modGlobalVariables.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(False), parent, kernel.Catalogue.Collection.First(Function(c) c.Name = name))
                                 Dim node As IQuaneVelProjectNode = kernel.Project.GetProjectNode(id)
                                 node.EndSetTagname(node.BeginSetTagname(clsGuid.GetGuid(False), tagname, Nothing, Nothing))
                                 Return node
                             End Function)
    End Function

    Private Function DeviceWindows() As Integer
        Return m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.Where(Function(w) TypeOf w.Source Is IQuaneVelProjectNode).Count)
    End Function

    Private Const CSECTION As String = "PWADDIN\" & GlobalConsts.CDESCRIPTOR_ID_PWDO_FDT

    ''' <summary>
    ''' Restarts the frame with PWDO_FDT and the stand-in DTMs, a scanned catalogue and a new project.
    ''' </summary>
    Private Sub StartWithFdtAddin()
        Dim dtmfolder As String = Path.Combine(m_Frame.Folder, "dtm")
        SimDtmFdt2.SimDtmFdt2Deployment.Deploy(dtmfolder)
        SimDtmFdt1.SimDtmFdt1Deployment.Deploy()
        m_Frame.SetValue(CSECTION, "PATH", Path.Combine(m_Frame.Folder, "PWDO_FDT.dll"))
        m_Frame.SetValue(CSECTION, "OBJECT", "clsPWDOFDT.PWDO_FDT")
        m_Frame.SetValue(CSECTION, "State", 1)
        m_Frame.SetValue(CSECTION, "RuntimeFrameConfig", "<configuration><appSettings><settings><add key=""EnabledFdtVersions"" value=""1 2""/>" &
                                                         "<add key=""AdditionalFdt2DtmPath"" value=""" & dtmfolder & """/><add key=""AppDomainCreationMode"" value=""Off""/>" &
                                                         "</settings></appSettings></configuration>")
        m_Frame.Restart("")
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
        m_Frame.OnGui(Sub()
                          modGlobalVariables.SOLRIRELAction.EndScanDeviceCatalogue(modGlobalVariables.SOLRIRELAction.BeginScanDeviceCatalogue(clsGuid.GetGuid(False), Nothing, Nothing))
                          modGlobalVariables.PWPO.Action.NewProject(clsGuid.GetGuid(False), "", QuaneVelEnumSaveMode.ID_SAVE_NO)
                      End Sub)
    End Sub

    Private Sub StopFdtAddin()
        Registry.LocalMachine.DeleteSubKeyTree(clsFrameFixture.CREGPATH & "\" & CSECTION, False)
        m_Frame.Stop()
        File.Delete(Path.Combine(m_Frame.Folder, "DeviceCatalogue.xml"))
        m_Frame.Start("")
    End Sub

    ''' <summary>
    ''' Datei > Neu, waiting until the click has returned.
    ''' </summary>
    Private Sub ClickNew()
        Dim main As Form = modGlobalVariables.MainForm
        Dim ar As IAsyncResult = main.BeginInvoke(New MethodInvoker(Sub() ClickOpened("&Datei", "&Neu")))
        m_Frame.WaitFor(Function() ar.IsCompleted)
        main.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' Adds an FDT 1.2 device (first in the tree) and an FDT 2 device, PX-21, and opens their Parameter windows.
    ''' </summary>
    Private Sub OpenParameterWindows()
        AddDevice(AddDevice(Nothing, "Simulated bus master (FDT 1.2)", "BUS1"), "Simulated temperature transmitter (FDT 1.2)", "TT-101")
        AddDevice(AddDevice(Nothing, "Simulated bus master", "BUS2"), "Simulated pressure transmitter", "PX-21")
        For Each tagname As String In New String() {"TT-101", "PX-21"}
            Dim windows As Integer = DeviceWindows()
            SelectInProjectTree(m_Frame, tagname)
            m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Parameter"))
            m_Frame.WaitFor(Function() DeviceWindows() = windows + 1)
        Next
    End Sub

    <Fact>
    Public Sub ClosingAProjectWithAnFdt12AndAnFdt2DeviceWindowOpenEnds()
        Try
            StartWithFdtAddin()
            OpenParameterWindows()

            ' Datei > Neu closes the project; its unload of the devices closes their windows
            ClickNew()
            Assert.Equal(0, DeviceWindows())
            Assert.Empty(m_Frame.OnGui(Function() Application.OpenForms.OfType(Of frmUnloadControl).ToArray))
        Finally
            StopFdtAddin()
        End Try
    End Sub

    Private Function PrintWindow(ByVal device As Boolean) As frmPWStdForm
        Return m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.OfType(Of frmPWStdForm).FirstOrDefault(Function(w) (TypeOf w.Source Is IQuaneVelProjectNode) = device AndAlso Controls(Of QuaneVel.Print.ctrlPWPrint)(w).Any))
    End Function

    <Fact>
    Public Sub ANewProjectAfterDeviceWindowsWereOpenHasNoDeviceOfTheClosedProjectSelected()
        Try
            StartWithFdtAddin()
            OpenParameterWindows()
            ' PX-21, selected by its window, gets a print window, which is no device window and stays open
            m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Druc&ken"))
            m_Frame.WaitFor(Function() PrintWindow(True) IsNot Nothing)

            ' the device windows closing one after the other select none of their devices again
            ClickNew()
            Assert.Null(m_Frame.OnGui(Function() modGlobalVariables.SOLRIREL.SelectedProjectNode))
            ' nor does the print window when it is selected after another window
            m_Frame.OnGui(Sub() ClickOpened("&Projekt", "&Drucken"))
            m_Frame.WaitFor(Function() PrintWindow(False) IsNot Nothing)
            m_Frame.OnGui(Sub() PrintWindow(True).TabPage.Selected = True)
            Assert.Null(m_Frame.OnGui(Function() modGlobalVariables.SOLRIREL.SelectedProjectNode))
            m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))
        Finally
            StopFdtAddin()
        End Try
    End Sub

    Private Function DeviceStatesMenu() As ToolStripMenuItem
        Return modGlobalVariables.MainForm.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Text = "&Projekt").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "&Get device states for complete project")
    End Function

    <Fact>
    Public Sub ANewProjectAfterConnectingAllDevicesLeavesTheMainWindowDisconnected()
        Try
            StartWithFdtAddin()
            AddDevice(AddDevice(Nothing, "Simulated bus master", "BUS2"), "Simulated pressure transmitter", "PX-21")
            ' with no node selected the Device menu connects all devices
            m_Frame.OnGui(Sub() modGlobalVariables.SOLRIREL.EndSetSelectedProjectNode(modGlobalVariables.SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(False), Nothing, Nothing, Nothing)))
            m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "&Verbindung aufbauen"))
            m_Frame.WaitFor(Function() DeviceStatesMenu.Enabled)

            ' Datei > Neu disconnects them; the main window's connect state follows
            ClickNew()
            m_Frame.WaitFor(Function() Not DeviceStatesMenu.Enabled)
        Finally
            StopFdtAddin()
        End Try
    End Sub

End Class
