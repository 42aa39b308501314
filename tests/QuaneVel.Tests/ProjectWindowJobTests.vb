Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' The project window's jobs (add, remove, move, sort, tag name through its tree and the device
''' menu) and the Edit menu's cut, copy and paste of project nodes.
''' </summary>
<Collection("Frame")>
Public Class ProjectWindowJobTests

    ''' <summary>
    ''' Shared fixture of the "Frame" collection. All four tests here drive the same running frame,
    ''' and each one calls NewPlant before it reads the tree.
    ''' </summary>
    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        ' Questions raised by the jobs in this class are answered Yes, so removing a device goes
        ' ahead instead of stopping at its confirmation.
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_YES
        ' Blocks until the project window exists, since every test here reads its tree.
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Finds the tree on the GUI thread on every call instead of keeping a reference, so each use
    ''' reads the project window as it stands at that moment.
    ''' </summary>
    Private Function Tree() As TreeView
        Return m_Frame.OnGui(Function() clsFrameFixture.FindControl(Of TreeView)(CType(m_Frame.Window(clsFrameFixture.CPROJECTWINDOW), Control)))
    End Function

    <Fact>
    Public Sub TheDeviceMenuAddsADeviceFromTheCatalogueAndRemovesIt()
        m_Frame.NewPlant()
        SelectInProjectTree(m_Frame, "HART Modem")

        ' Modal opens frmNewModule through Gerätedaten > Gerät hinzufügen and handles it: it
        ' selects the catalogue's Flowmeter row and presses OK, adding that device under the
        ' selected modem.
        modFrameJobs.Modal(Of frmNewModule)(m_Frame, Sub() ClickOpened("&Gerätedaten", "&Gerät hinzufügen"),
                                           Sub(frm) m_Frame.OnGui(Sub()
                                                                      frm.lsvDevice.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Flowmeter").Selected = True
                                                                      frm.btOk.PerformClick()
                                                                  End Sub))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "HART Modem").Nodes.Count = 2)

        SelectInProjectTree(m_Frame, "FT101")
        ' Cleared here so that the single message asserted below can only come from the removal.
        m_Frame.Messages.Clear()
        m_Frame.OnGui(Sub() ClickOpened("&Gerätedaten", "Gerä&t entfernen"))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "FT101") Is Nothing)
        Assert.Single(m_Frame.Messages)
        ' Counted in the kernel's project, not in the tree, so this checks that the removal
        ' reached the model as well as the view.
        Assert.Equal(2, modGlobalVariables.SOLRIREL.Project.Collection.Count)
    End Sub

    <Fact>
    Public Sub TagNameSortAndMoveShowInTheTree()
        ' NewPlant returns FT101's project node. Its first parent is the modem, which receives a
        ' second flowmeter directly through the action, without the dialog.
        Dim ft As IQuaneVelProjectNode = m_Frame.NewPlant()
        m_Frame.OnGui(Function() modGlobalVariables.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(False), ft.Parents(0), modGlobalVariables.SOLRIREL.Catalogue.Collection.First(Function(c) c.Name = "Flowmeter")))
        ' The test does not know the tag name the new flowmeter gets, so it reads the label from
        ' the tree. Index 1 relies on the new node following FT101.
        Dim second As String = m_Frame.OnGui(Function() TreeNodeOf(Tree, "HART Modem").Nodes(1).Text)

        ' The label edited in the tree becomes the node's tag name.
        m_Frame.OnGui(Sub()
                          Dim tn As TreeNode = TreeNodeOf(Tree, second)
                          ' BeginEdit opens the label's edit box. Its text is replaced, and
                          ' EndEdit(False) commits the edit instead of cancelling it.
                          tn.BeginEdit()
                          Controls(Of TextBox)(Tree).First.Text = "AA100"
                          tn.EndEdit(False)
                      End Sub)
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "AA100") IsNot Nothing)
        ' Single also checks that exactly one project node carries the new tag.
        Assert.Equal("AA100", modGlobalVariables.SOLRIREL.Project.GetProjectNodeByTag("AA100").Single.Tagname)

        SelectInProjectTree(m_Frame, "HART Modem")
        ' Ascending puts AA100 before FT101. Descending then brings FT101 to the front, so each
        ' wait proves that its sort ran.
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "Projektknoten aufsteigend sortieren"))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "HART Modem").Nodes(0).Text = "AA100")
        m_Frame.OnGui(Sub() ClickOpened("&Projekt", "Projektknoten absteigend sortieren"))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "HART Modem").Nodes(0).Text = "FT101")

        ' A node moved onto the host stands beside the modem.
        m_Frame.OnGui(Function() modGlobalVariables.SOLRIREL.Project.EndMoveProjectNode(modGlobalVariables.SOLRIREL.Project.BeginMoveProjectNode(clsGuid.GetGuid(False), ft.Id, "", Nothing, Nothing)))
        m_Frame.WaitFor(Function() Tree.Nodes(0).Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = "FT101"))
        ' After the move, AA100 is the only child left under the modem.
        Assert.Equal(New String() {"AA100"}, m_Frame.OnGui(Function() TreeNodeOf(Tree, "HART Modem").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray))
    End Sub

    <Fact>
    Public Sub CutAndPasteMoveANodeThroughTheClipboard()
        m_Frame.NewPlant()
        ' With Nothing as parent, the second HART Modem is added at the same level as the first.
        ' Tree.Nodes(0) then has two children.
        m_Frame.OnGui(Function() modGlobalVariables.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(False), Nothing, modGlobalVariables.SOLRIREL.Catalogue.Collection.First(Function(c) c.Name = "HART Modem")))
        m_Frame.WaitFor(Function() Tree.Nodes(0).Nodes.Count = 2)

        SelectInProjectTree(m_Frame, "FT101")
        m_Frame.OnGui(Sub() ClickOpened("&Bearbeiten", "&Kopieren"))
        m_Frame.OnGui(Sub() ClickOpened("&Bearbeiten", "&Ausschneiden"))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "FT101") Is Nothing)
        Assert.Equal(2, modGlobalVariables.SOLRIREL.Clipboard.Collection.Count)

        ' The second modem takes the cut node.
        m_Frame.OnGui(Sub()
                          Tree.SelectedNode = Tree.Nodes(0).Nodes(1)
                          ' The last entry is the one the cut added.
                          Dim clip As IQuaneVelClipboardNode = modGlobalVariables.SOLRIREL.Clipboard.Collection.Last
                          modGlobalVariables.SOLRIREL.EndSetSelectedClipboardNode(modGlobalVariables.SOLRIREL.BeginSetSelectedClipboardNode(clsGuid.GetGuid(False), clip, Nothing, Nothing))
                      End Sub)
        ' Waits until the kernel reports a selected project node, so that Einfügen cannot run
        ' before the selection has arrived.
        m_Frame.WaitFor(Function() modGlobalVariables.SOLRIREL.SelectedProjectNode IsNot Nothing)
        m_Frame.OnGui(Sub() ClickOpened("&Bearbeiten", "&Einfügen"))
        m_Frame.WaitFor(Function() Tree.Nodes(0).Nodes(1).Nodes.Count = 1)
        Assert.Equal("FT101", m_Frame.OnGui(Function() Tree.Nodes(0).Nodes(1).Nodes(0).Text))
        ' The first modem ends up with no children, which shows that the paste moved FT101 rather
        ' than copying it.
        Assert.Empty(m_Frame.OnGui(Function() Tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).ToArray))
    End Sub

    <Fact>
    Public Sub UploadIsOfferedForAProjectWhoseFirstDeviceIsNotInTheCatalogue()
        Dim filename As String = m_Frame.TempFile("unknown-modem.PW6")
        m_Frame.NewPlant()
        ' The save writes the plant as text into the PW6 file, and the next statement rewrites the
        ' modem's CatalogueId in that text.
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndSaveProject(modGlobalVariables.SOLRIRELAction.BeginSaveProject(clsGuid.GetGuid(False), filename, False, Nothing, Nothing))))
        ' The modem's type is not in this catalogue, as in a project from another installation.
        File.WriteAllText(filename, File.ReadAllText(filename).Replace("CatalogueId=""{MODEM}""", "CatalogueId=""{UNKNOWN}"""))

        ' Opens the edited file. FT101 must still appear in the tree even though its modem's
        ' catalogue id now matches no catalogue entry.
        Assert.True(m_Frame.OnGui(Function() modGlobalVariables.SOLRIRELAction.EndOpenProject(modGlobalVariables.SOLRIRELAction.BeginOpenProject(clsGuid.GetGuid(False), filename, QuaneVelEnumSaveMode.ID_SAVE_NO, Nothing, Nothing))))
        m_Frame.WaitFor(Function() TreeNodeOf(Tree, "FT101") IsNot Nothing)

        ' The flowmeter below it supports the upload.
        m_Frame.WaitFor(Function() MenuItem("&Projekt", "&Upload").Enabled AndAlso MenuItem("&Projekt", "&Download").Enabled)
        ' Closes the menus read by the wait above, so that none stays open in the shared frame for
        ' the next test.
        m_Frame.OnGui(Sub() CloseMenus())
    End Sub

End Class
