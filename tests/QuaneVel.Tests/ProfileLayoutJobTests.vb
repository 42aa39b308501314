Imports Crownwood.DotNetMagic.Controls
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The project's window state that the option "Projektzustand beim Projekt-Laden wiederherstellen"
''' restores when a project is opened.
''' </summary>
<Collection("Frame")>
Public Class ProfileLayoutJobTests

    Private Const CERRORLOG As String = "####ERRORLOG####"
    Private Const CPROJECTADDIN As String = "{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"
    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    Private Sub SetReloadProjectLayout(ByVal value As Boolean)
        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   frm.chkReloadProjectLayout.Checked = value
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
    End Sub

    ''' <summary>
    ''' What the main window's tab pages (only the selected ones with selected) show: the
    ''' device's tag name for a window of a project node, the type info for any other window, ""
    ''' for an empty page.
    ''' </summary>
    Private Function Tabs(Optional ByVal selected As Boolean = False) As String()
        Return m_Frame.OnGui(Function()
                                 Dim main As frmMain = modGlobalVariables.MainForm
                                 Dim shown As New List(Of String)
                                 Dim leaf As TabGroupLeaf = main.TabbedMDIContainer.FirstLeaf
                                 Do While leaf IsNot Nothing
                                     For Each page As TabPage In leaf.TabPages
                                         Dim win As IQuaneVelWindow = TryCast(main.GetControlForTabPage(page), IQuaneVelWindow)
                                         If Not selected OrElse page.Selected Then shown.Add(If(win Is Nothing, "", If(TypeOf win.Source Is IQuaneVelProjectNode, CType(win.Source, IQuaneVelProjectNode).Tagname, win.UiTypInfo)))
                                     Next
                                     leaf = main.TabbedMDIContainer.NextLeaf(leaf)
                                 Loop
                                 Return shown.OrderBy(Function(s) s).ToArray
                             End Function)
    End Function

    <Fact>
    Public Sub OpeningAProjectShowsItsDeviceAndAddinWindowsInTheirTabsAndClosesTheOthers()
        SetReloadProjectLayout(True)
        Dim filename As String = m_Frame.TempFile("layout.PW6")
        Dim ft As IQuaneVelProjectNode = m_Frame.NewPlant()
        m_Frame.OnGui(Sub() modUseCase.DevicePrint(ft, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, ""))
        m_Frame.WaitFor(Function() Tabs.Length = 1)
        ' The project's print window is none of the project's saved windows: its saved tab, between
        ' FT101's and the Fehler Monitor's, is dropped, and the tab selected on saving is selected again.
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "&Drucken"))
        m_Frame.WaitFor(Function() Tabs.Length = 2)
        m_Frame.OnGui(Sub() modGlobalVariables.PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), modGlobalVariables.PWPO.GetAddin(CPROJECTADDIN), QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, CERRORLOG, Nothing, Nothing))
        m_Frame.WaitFor(Function() Tabs.Length = 3)
        m_Frame.OnGui(Sub() CType(m_Frame.Window(CERRORLOG), frmPWStdForm).TabPage.Selected = True)
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndSaveProject(modGlobalVariables.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(False), filename, False, Nothing, Nothing))))

        Dim recent As String = m_Frame.OnGui(Function() MenuItem("&Datei").DropDownItems.OfType(Of ToolStripMenuItem).First(Function(m) m.Available AndAlso m.Text.EndsWith("\" & Path.GetFileName(filename))).Text)
        m_Frame.Click("&Datei", recent)

        m_Frame.WaitFor(Function() Tabs.SequenceEqual(New String() {CERRORLOG, "FT101"}))
        Assert.Equal(New String() {CERRORLOG}, Tabs(True))
        Assert.Equal(2, m_Frame.OnGui(Function() Application.OpenForms.OfType(Of frmUiWindow).Count))
        SetReloadProjectLayout(False)
        m_Frame.OnGui(Sub() ClickOpened("&Fenster", "&Alle Fenster schließen"))
    End Sub

End Class
