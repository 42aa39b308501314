Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The File menu's jobs: a project made, saved, closed and opened again from the recent files,
''' the save question, a missing file and the command-line switches.
''' </summary>
<Collection("Frame")>
Public Class FileJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        ' Questions are answered No unless a test sets another answer.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        ' Every test reads the project tree, so construction waits for the project window.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    Private Sub Save(ByVal filename As String)
        ' Saves through the kernel action without the file dialog; End returns whether the save
        ' succeeded, which must be True.
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndSaveProject(modGlobalVariables.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(False), filename, False, Nothing, Nothing))))
    End Sub

    Private Sub ClickRecentFile(ByVal filename As String)
        ' Looks in the first top-level menu for an available entry ending in a backslash and the
        ' file name, so only the name has to match the end of the caption.
        Dim caption As String = m_Frame.OnGui(Function() modGlobalVariables.MainForm.stripMenu.Items.OfType(Of ToolStripMenuItem).First.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(m) m.Available AndAlso m.Text.EndsWith("\" & Path.GetFileName(filename))).Text)
        m_Frame.Click("&Datei", caption)
    End Sub

    <Fact>
    Public Sub ProjectSavedClosedAndOpenedAgainShowsTheSameTree()
        Dim filename As String = m_Frame.TempFile("plant.PW6")
        m_Frame.NewPlant()
        Save(filename)
        ' Taken after saving, so the root shows the file name; compared again after reopening.
        Dim tree As String() = m_Frame.ProjectTree()
        ' Two spaces of indentation per level: file root, modem, device.
        Assert.Equal(New String() {"plant.PW6", "  HART Modem", "    FT101"}, tree)

        m_Frame.Click("&Datei", "Sch&ließen")
        ' A closed project leaves only the unnamed root.
        Assert.Equal(New String() {"<NONAME>"}, m_Frame.ProjectTree())

        ClickRecentFile(filename)
        Assert.Equal(tree, m_Frame.ProjectTree())
        ' Project.Name holds the full path the project was saved under.
        Assert.Equal(filename, modGlobalVariables.SOLRIREL.Project.Name)
    End Sub

    <Fact>
    Public Sub ClosingAChangedProjectAsksAndSavesTheChanges()
        Dim filename As String = m_Frame.TempFile("asked.PW6")
        Dim ft As IQuaneVelProjectNode = m_Frame.NewPlant()
        Save(filename)
        ' Renaming the tag after the save leaves the project changed, so closing must ask.
        m_Frame.OnGui(Function() ft.EndSetTagname(ft.BeginSetTagname(clsGuid.GetGuid(False), "FT102", Nothing, Nothing)))
        ' Cleared so that only the messages of the close are checked.
        m_Frame.Messages.Clear()
        ' Yes to the save question makes the close write the file.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_YES

        m_Frame.Click("&Datei", "Sch&ließen")

        Assert.Contains(m_Frame.Messages, Function(m) m.Contains("geändert"))
        ' The file holds the new tag name as an attribute, showing that the answer led to a save.
        Assert.Contains("Tagname=""FT102""", File.ReadAllText(filename))
    End Sub

    <Fact>
    Public Sub AMissingRecentFileGivesTheKernelsMessage()
        Dim filename As String = m_Frame.TempFile("gone.PW6")
        m_Frame.NewPlant()
        Save(filename)
        m_Frame.Click("&Datei", "Sch&ließen")
        ' Deleted after closing, so the recent-file entry stays but its file is gone.
        File.Delete(filename)
        m_Frame.Messages.Clear()

        ClickRecentFile(filename)

        Assert.Contains(m_Frame.Messages, Function(m) m.Contains(filename) AndAlso m.Contains("nicht gefunden"))
    End Sub

    <Fact>
    Public Sub TemplateAndProjectSwitchesOpenTheirFilesAtStart()
        Dim template As String = m_Frame.TempFile("plant.TP6")
        Dim project As String = m_Frame.TempFile("start.PW6")
        m_Frame.NewPlant()
        Save(project)
        ' The template is saved from the same two-node plant as the project.
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndSaveTemplate(modGlobalVariables.SOLRIRELAction.BeginSaveTemplate(clsGuid.GetGuid(False), template, Nothing, Nothing))))

        m_Frame.Restart("/TEMPLATE=" & template)
        ' A template opens as an unnamed project holding the template's nodes, here in sorted
        ' order.
        Assert.Equal("", modGlobalVariables.SOLRIREL.Project.Name)
        Assert.Equal(New String() {"HART Modem", "FT101"}, modGlobalVariables.SOLRIREL.Project.SortedCollection.Select(Function(n) n.Caption).ToArray)

        m_Frame.Restart("/PROJECT=" & project)
        Assert.Equal(project, modGlobalVariables.SOLRIREL.Project.Name)
        ' The project switch opens the saved file itself, with its two nodes.
        Assert.Equal(2, modGlobalVariables.SOLRIREL.Project.Collection.Count)
    End Sub

    ''' <summary>
    ''' Types the file name into the kernel's file dialog and accepts it.
    ''' </summary>
    Private Sub AnswerFileDialog(ByVal menu As String, ByVal filename As String)
        modFrameJobs.Modal(m_Frame, Sub() ClickOpened("&Datei", menu),
                           Function(f) f.AcceptButton IsNot Nothing AndAlso Controls(Of ComboBox)(f).Any,
                           Sub(f) m_Frame.OnGui(Sub()
                                                    ' The dialog is recognized by having an AcceptButton
                                                    ' and a combo box; the path goes into its visible
                                                    ' drop-down combo, and the AcceptButton confirms it.
                                                    Controls(Of ComboBox)(f).First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = filename
                                                    CType(f.AcceptButton, Button).PerformClick()
                                                End Sub))
    End Sub

    <Fact>
    Public Sub SaveAsAndOpenAskForTheFileName()
        Dim filename As String = m_Frame.TempFile("asked-for.PW6")
        m_Frame.NewPlant()
        AnswerFileDialog("Speichern &unter", filename)
        ' Save As names the project with the typed full path.
        Assert.Equal(filename, modGlobalVariables.SOLRIREL.Project.Name)
        Dim tree As String() = m_Frame.ProjectTree()

        m_Frame.Click("&Datei", "Sch&ließen")
        AnswerFileDialog("&Öffnen", filename)
        Assert.Equal(filename, modGlobalVariables.SOLRIREL.Project.Name)
        ' Opening through the dialog after closing brings back the same tree.
        Assert.Equal(tree, m_Frame.ProjectTree())
    End Sub

End Class
