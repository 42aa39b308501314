Imports JALREFEN.Interfaces
Imports QuaneVel

''' <summary>
''' The start of the frame: the kernel loaded by its registry settings, the UI kernel and the main
''' window with its menus and the two standard windows.
''' </summary>
<Collection("Frame")>
Public Class StartTests

    ''' <summary>
    ''' Shared fixture of the "Frame" collection. These tests start and restart the frame through
    ''' it.
    ''' </summary>
    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
    End Sub

    <Fact>
    Public Sub MainWindowComesUpWithTheKernelJoined()
        Dim kernel As IQuaneVelKernel = modGlobalVariables.SOLRIREL
        ' The kernel's type is checked by its full name as a string.
        Assert.Equal("SOLRIREL.clsQuaneVelKernel", kernel.GetType.FullName)
        ' The main application object and the kernel each hold the other, and both links are
        ' checked.
        Assert.Same(kernel, modGlobalVariables.PWPO.QuaneVelKernel)
        Assert.Same(modGlobalVariables.PWPO, kernel.UserInterface)
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.MainForm.Visible))
        Dim menus As String() = m_Frame.OnGui(Function() modGlobalVariables.MainForm.stripMenu.Items.OfType(Of ToolStripMenuItem).Select(Function(m) m.Text).ToArray)
        ' Top-level menu texts in their displayed order, with the access-key ampersands included.
        Assert.Equal(New String() {"&Datei", "&Bearbeiten", "&Ansicht", "&Projekt", "&Gerätedaten", "&Extras", "&Fenster", "&Hilfe"}, menus)
        ' Both standard windows may appear after the main form does, so the test waits for them.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing AndAlso m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW) IsNot Nothing)
        Assert.Equal(3, modGlobalVariables.ADDINCol.Count)
    End Sub

    <Fact>
    Public Sub AStartWithProtWritesEveryLineOfALogEntryToTheFile()
        Dim filename As String = m_Frame.TempFile("quanevel.log")
        ' Restarts the frame with /PROT naming the log file. The wait below covers the time the
        ' start takes to create that file.
        m_Frame.Restart("/PROT=" & filename)
        Try
            m_Frame.WaitFor(Function() File.Exists(filename))
            Dim log As IQuaneVelLog = modGlobalVariables.SOLRIREL.Log
            ' The warning's text holds an empty line between its two lines of text. The assertion
            ' looks for a file line ending in " 3 devices found", so the last line of the entry
            ' must reach the file with its own line prefix.
            log.EndAdd(log.BeginAdd(PWUtil5.clsGuid.GetGuid(False), modGlobalVariables.PWPO, Nothing, JALREFEN.Enumerations.QuaneVelEnumLogTyp.ID_LOG_WARNING, "Scan started" & vbCrLf & vbCrLf & "3 devices found", Nothing, Nothing))
            Assert.Contains(File.ReadAllLines(filename), Function(l) l.EndsWith(" 3 devices found"))
        Finally
            ' Runs even when an assertion fails, restarting without /PROT so that later tests in
            ' the collection get a frame without the log file.
            m_Frame.Restart("")
        End Try
    End Sub

End Class
