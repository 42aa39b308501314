Imports JALREFEN.Interfaces
Imports QuaneVel

''' <summary>
''' The start of the frame: the kernel loaded by its registry settings, the UI kernel and the main
''' window with its menus and the two standard windows.
''' </summary>
<Collection("Frame")>
Public Class StartTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
    End Sub

    <Fact>
    Public Sub MainWindowComesUpWithTheKernelJoined()
        Dim kernel As IQuaneVelKernel = modGlobalVariables.SOLRIREL
        Assert.Equal("SOLRIREL.clsQuaneVelKernel", kernel.GetType.FullName)
        Assert.Same(kernel, modGlobalVariables.PWPO.QuaneVelKernel)
        Assert.Same(modGlobalVariables.PWPO, kernel.UserInterface)
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.MainForm.Visible))
        Dim menus As String() = m_Frame.OnGui(Function() modGlobalVariables.MainForm.stripMenu.Items.OfType(Of ToolStripMenuItem).Select(Function(m) m.Text).ToArray)
        Assert.Equal(New String() {"&Datei", "&Bearbeiten", "&Ansicht", "&Projekt", "&Gerätedaten", "&Extras", "&Fenster", "&Hilfe"}, menus)
        Dim windows As String() = m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.Select(Function(w) w.UiTypInfo).ToArray)
        Assert.Contains("{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}", windows)
        Assert.Contains("{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}", windows)
        Assert.Equal(3, modGlobalVariables.ADDINCol.Count)
    End Sub

End Class
