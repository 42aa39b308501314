Imports System.Drawing
Imports Crownwood.DotNetMagic.Docking
Imports JALREFEN.Enumerations
Imports Microsoft.Win32
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The main window's size and its docking windows' layout, kept at the end and restored at the
''' next start.
''' </summary>
<Collection("Frame")>
Public Class DockLayoutJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing AndAlso m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW) IsNot Nothing)
    End Sub

    <Fact>
    Public Sub WideDocksOfABigMainWindowComeBackAtTheNextStartBesideTheErrorLog()
        ' The main window made big and its docking windows dragged wide, then kept as at Datei > Beenden.
        m_Frame.OnGui(Sub()
                          Dim main As frmMain = modGlobalVariables.MainForm
                          main.Size = New Size(1240, 960)
                          main.Controls.OfType(Of Zone).Single(Function(z) z.Dock = DockStyle.Left).Width = 447
                          main.Controls.OfType(Of Zone).Single(Function(z) z.Dock = DockStyle.Right).Width = 668
                          modWindow.WindowSaveScreenPosition(main, modWindow.GetScreenPosition(main))
                          clsProfile.SaveDockingLayout()
                      End Sub)
        m_Frame.Restart("")

        Assert.Equal(New Size(1240, 960), m_Frame.OnGui(Function() modGlobalVariables.MainForm.Size))
        Assert.Equal(New Integer() {447, 668}, m_Frame.OnGui(Function() modGlobalVariables.MainForm.Controls.OfType(Of Zone).OrderBy(Function(z) z.Dock).Select(Function(z) z.Width).ToArray))

        ' Made small again, the main window keeps room for its tabs beside the docks, where the error log opens.
        m_Frame.OnGui(Sub() modGlobalVariables.MainForm.Size = New Size(857, 473))
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.MainForm.tabgrpMain.Width) > 0)
        m_Frame.OnGui(Sub() modGlobalVariables.PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), modGlobalVariables.PWPO.GetAddin("{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"), QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, "####ERRORLOG####", Nothing, Nothing))
        m_Frame.WaitFor(Function() m_Frame.Window("####ERRORLOG####") IsNot Nothing)
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))

        ' Later starts come up in the first size again.
        File.Delete(Path.Combine(m_Frame.Folder, "DockingConfig.xml"))
        Registry.CurrentUser.DeleteSubKeyTree(clsFrameFixture.CREGPATH & "\Windows", False)
    End Sub

End Class
