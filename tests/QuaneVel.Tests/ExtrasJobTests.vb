Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The jobs of the Extras menu (options, add-in manager, catalogue administration), the device
''' catalogue window and the profiles of the Project menu.
''' </summary>
<Collection("Frame")>
Public Class ExtrasJobTests

    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        ' Message boxes raised during these tests are answered No.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        ' Several tests use the device catalogue window, so construction waits until it exists.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW) IsNot Nothing)
    End Sub

    Private Function Button(ByVal frm As Form, ByVal name As String) As Button
        ' First throws if no button has that name, so the test fails at the lookup.
        Return Controls(Of Button)(frm).First(Function(b) b.Name = name)
    End Function

    Private Function CatalogueEntries() As String()
        ' Collects the item texts of all ListViews in the catalogue window on the GUI thread, so a
        ' test can ask whether an entry is listed whichever list holds it.
        Return m_Frame.OnGui(Function() Controls(Of ListView)(CType(m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW), Control)).SelectMany(Function(l) l.Items.Cast(Of ListViewItem)).Select(Function(i) i.Text).ToArray)
    End Function

    <Fact>
    Public Sub AnOptionSavedIsReadBackAtTheNextStart()
        Dim maximized As Boolean
        ' The option is flipped from its current value, so the test doesn't depend on the state
        ' left by earlier runs; maximized keeps the new value for the check after the restart.
        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() m_Frame.OnGui(Sub() ClickOpened("&Extras", "&Optionen")),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   maximized = Not frm.chkMaximizeParWindows.Checked
                                                                   frm.chkMaximizeParWindows.Checked = maximized
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
        ' After the restart, the dialog shows the option as read from the saved settings, not from
        ' the previous form.
        m_Frame.Restart("")

        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   Assert.Equal(maximized, frm.chkMaximizeParWindows.Checked)
                                                                   ' Sets the option back to its starting value, since
                                                                   ' maximized is the inverse of that value.
                                                                   frm.chkMaximizeParWindows.Checked = Not maximized
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
    End Sub

    <Fact>
    Public Sub TheAddinManagerUnloadsLoadsShowsInfoAndKeepsLoadOnStart()
        Const CCATALOGUE As String = "{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}"
        Const CPROJECTTREE As String = "{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"
        ' Selects the row whose descriptor Id matches, ignoring case; First throws if the add-in
        ' isn't listed.
        Dim pick As Action(Of frmAddinManager, String) = Sub(frm, id) m_Frame.OnGui(Sub() frm.lsvAddins.Items.Cast(Of ListViewItem).First(Function(i) String.Equals(CType(i.Tag, clsAddinDesc).Id, id, StringComparison.OrdinalIgnoreCase)).Selected = True)
        modFrameJobs.Modal(Of frmAddinManager)(m_Frame, Sub() ClickOpened("&Extras", "&Addins"),
            Sub(frm)
                pick(frm, CCATALOGUE)
                ' Unloading removes the add-in from GetAddin's lookup and loading brings it back;
                ' each state is checked right after its click.
                m_Frame.OnGui(Sub() frm.btUnload.PerformClick())
                Assert.Null(modGlobalVariables.PWPO.GetAddin(CCATALOGUE))
                m_Frame.OnGui(Sub() frm.btLoad.PerformClick())
                Assert.NotNull(modGlobalVariables.PWPO.GetAddin(CCATALOGUE))
                ' The cleared load-on-start mark is what the second dialog checks after OK has
                ' stored it.
                m_Frame.OnGui(Sub() frm.chkLoadOnStart.Checked = False)

                pick(frm, CPROJECTTREE)
                ' The info dialog is recognized as any form other than the manager that contains a
                ' ctrlInfo control; the handler closes it, and Modal returns it for the label
                ' check.
                Dim info As Form = modFrameJobs.Modal(m_Frame, Sub() frm.btInfo.PerformClick(),
                                                      Function(f) f IsNot frm AndAlso Controls(Of Control)(f).Any(Function(c) c.GetType.Name = "ctrlInfo"),
                                                      Sub(f) m_Frame.OnGui(Sub() f.Close()))
                ' The project-tree add-in's info must show a label containing PWPROJECT.
                Assert.Contains(Controls(Of Label)(info), Function(l) l.Text.Contains("PWPROJECT"))
                m_Frame.OnGui(Sub() frm.btOK.PerformClick())
            End Sub)

        ' The load-on-start mark is read back from the settings.
        modFrameJobs.Modal(Of frmAddinManager)(m_Frame, Sub() ClickOpened("&Extras", "&Addins"),
            Sub(frm)
                pick(frm, CCATALOGUE)
                m_Frame.OnGui(Sub()
                                  Assert.False(frm.chkLoadOnStart.Checked)
                                  ' Restores load-on-start so the catalogue add-in is loaded at
                                  ' later starts as before.
                                  frm.chkLoadOnStart.Checked = True
                                  frm.btOK.PerformClick()
                              End Sub)
            End Sub)

        ' The reloaded add-in shows its window again (F3).
        m_Frame.OnGui(Sub() ClickOpened("&Ansicht", "&Gerätekatalog"))
        ' The catalogue window must be back, which the constructors of later tests also wait for.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' The catalogue window rebuilds its list at the next selection in its trees.
    ''' </summary>
    Private Sub WaitForEntries(ByVal flowmeter As Boolean)
        Dim watch As Stopwatch = Stopwatch.StartNew
        Do
            m_Frame.OnGui(Sub()
                              ' Only the visible tree is used; with no tree or an empty one the
                              ' pass does nothing and the loop tries again.
                              Dim tree As TreeView = Controls(Of TreeView)(CType(m_Frame.Window(clsFrameFixture.CCATALOGUEWINDOW), Control)).FirstOrDefault(Function(t) t.Visible)
                              If tree Is Nothing OrElse tree.Nodes.Count = 0 Then Exit Sub
                              ' Clearing the selection first makes selecting the first node a real
                              ' change even if it was already selected, which triggers the
                              ' rebuild.
                              tree.SelectedNode = Nothing
                              tree.SelectedNode = tree.Nodes(0)
                          End Sub)
            ' Stops as soon as the presence of Flowmeter matches the wish, or after 10 seconds,
            ' trying every 100 ms.
            If CatalogueEntries.Contains("Flowmeter") = flowmeter OrElse watch.ElapsedMilliseconds > 10000 Then Exit Do
            Threading.Thread.Sleep(100)
        Loop
        ' Checked again after a timeout so that a failure message lists the entries actually
        ' shown.
        Assert.True(CatalogueEntries.Contains("Flowmeter") = flowmeter, String.Join(", ", CatalogueEntries))
    End Sub

    <Fact>
    Public Sub TheCatalogueWindowShowsTheScanAndTheAdministrationHidesAnEntry()
        m_Frame.NewPlant()
        ' Runs the catalogue scan on the GUI thread and waits for its result by calling End
        ' straight after Begin, so Flowmeter exists before the window is checked.
        m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndScanDeviceCatalogue(modGlobalVariables.SOLRIRELAction.BeginScanDeviceCatalogue(clsGuid.GetGuid(False), Nothing, Nothing)))
        WaitForEntries(True)

        Dim hide As Action(Of Boolean) = Sub(visible) modFrameJobs.Modal(Of frmDeviceSelector)(m_Frame, Sub() ClickOpened("&Extras", "&Gerätekatalog Verwaltung"),
                                                    Sub(frm) m_Frame.OnGui(Sub()
                                                                               ' A checked item in the administration list means
                                                                               ' visible; OK applies it.
                                                                               frm.lsvModule.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Flowmeter").Checked = visible
                                                                               Button(frm, "btOk").PerformClick()
                                                                           End Sub))
        hide(False)
        ' The kernel's catalogue entry is hidden as soon as OK returns; the window's list follows
        ' only at its next rebuild, which WaitForEntries forces.
        Assert.False(modGlobalVariables.SOLRIREL.Catalogue.Collection.First(Function(c) c.Name = "Flowmeter").Visible)
        WaitForEntries(False)

        ' Shows Flowmeter again so later tests find it in the catalogue.
        hide(True)
        WaitForEntries(True)
    End Sub

    <Fact>
    Public Sub AProfileAddedIsKeptWithTheProjectAndListedAfterARestart()
        ' The profiles are persistent data of the project: saved and opened with it.
        Dim filename As String = m_Frame.TempFile("profiles.PW6")
        m_Frame.NewPlant()
        modFrameJobs.Modal(Of frmProfile)(m_Frame, Sub() ClickOpened("&Projekt", "&Profil", "&Hinzufügen / Ändern"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   ' Only the name box is filled; OK adds the profile
                                                                   ' to the new plant.
                                                                   Controls(Of TextBox)(frm).First(Function(t) t.Name = "txtName").Text = "Messung"
                                                                   Button(frm, "btOK").PerformClick()
                                                               End Sub))
        ' Saving is needed because the profiles are written with the project file, which the
        ' /PROJECT switch then opens at start.
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndSaveProject(modGlobalVariables.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(False), filename, False, Nothing, Nothing))))
        m_Frame.Restart("/PROJECT=" & filename)

        Dim entry As String = m_Frame.OnGui(Function()
                                                Dim profiles As ToolStripMenuItem = MenuItem("&Projekt", "&Profil")
                                                ' The submenu is opened so its profile entries can
                                                ' be read; CloseMenus closes it afterwards.
                                                profiles.ShowDropDown()
                                                Return profiles.DropDownItems.OfType(Of ToolStripMenuItem).Select(Function(m) m.Text).FirstOrDefault(Function(t) t.EndsWith("Messung"))
                                            End Function)
        m_Frame.OnGui(Sub() CloseMenus())
        ' Profile entries carry a number; the only added profile appears as "1  Messung" with two
        ' spaces.
        Assert.Equal("1  Messung", entry)
        ' Choosing the profile must log no error, checked by comparing the error count before and
        ' after.
        Dim before As Integer = Errors.Length
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "&Profil", entry))
        Assert.Equal(before, Errors.Length)

        modFrameJobs.Modal(Of frmProfile)(m_Frame, Sub() ClickOpened("&Projekt", "&Profil", "Umbe&nennen / Löschen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   Dim list As ListBox = Controls(Of ListBox)(frm).First
                                                                   list.SelectedItem = "Messung"
                                                                   Button(frm, "btDelete").PerformClick()
                                                                   ' Deleting the only profile empties the list before
                                                                   ' OK commits the change.
                                                                   Assert.Empty(list.Items)
                                                                   Button(frm, "btOK").PerformClick()
                                                               End Sub))
        ' After OK the collection holds no non-default profile.
        Assert.Equal(0, modGlobalVariables.ProfileCol.NonDefaultProfilesCount)
    End Sub

End Class
