' Builds the main window's toolbars and File menu, keeps their enabled states in step with the
' selected project node, and restores toolbar placement from a saved layout. Each Create...Toolbar
' method first points currentToolstrip at a new strip, then creates buttons that call the same
' click handlers as the menu items. It registers them through AddButton, calls UpdateAddinMenu for
' the matching menu type, and ends with an Update method that sets Enabled from the selection, the
' node's catalogue use cases and m_UserRoleFlag. The recent-file list lives in the five-slot array
' m_RecentFiles, indexed 1 to 5, and UpdateRecentFiles copies it into the mnRecentFiles items.
' CreateFileMenu must therefore run before any recent-file update.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Resources
Imports System.Windows.Forms
Imports QuaneVel.LanguageResource
Imports JALREFEN
Imports PWUtil5

Namespace QuaneVel
Partial Friend Class frmMain
    Inherits PWUtil5.frmBaseForm
    Implements JALREFEN.Interfaces.IQuaneVelWindow

    ''' <summary>
    ''' Takes every toolstrip out of every panel into a dictionary keyed by control Name. It then
    ''' rejoins the strips named in profilelist at their saved panel, position and row, and appends
    ''' any strip the profile does not mention to the right end of the top panel's first row.
    ''' Profile entries with no matching strip are skipped. Two strips with the same Name would make
    ''' the dictionary Add throw. The whole rebuild runs under the lock on m_ToolBarList.
    ''' </summary>
    Friend Sub SetToolStripsLayout(ByVal profilelist As List(Of clsProfileToolStrip))
        Dim actc As Dictionary(Of String, ToolStrip)
        SyncLock m_ToolBarList
            actc = New Dictionary(Of String, ToolStrip)
            For Each tsp As ToolStripPanel In m_ToolstripPanelList
                ' Always removes index 0 until the panel is empty; a For Each over Controls would
                ' fail because the collection changes while it is walked.
                While (tsp.Controls.Count > 0)
                    actc.Add(tsp.Controls(0).Name, CType(tsp.Controls(0), ToolStrip))
                    tsp.Controls.RemoveAt(0)
                End While
            Next

            For Each pts As clsProfileToolStrip In profilelist
                If actc.ContainsKey(pts.UniqueName) Then
                    Dim ts As System.Windows.Forms.ToolStrip = actc(pts.UniqueName)
                    ' The Alignment value is used directly as an index into m_ToolstripPanelList,
                    ' so the enum order and the panel list order must agree.
                    Dim tsp As ToolStripPanel = m_ToolstripPanelList(CInt((pts.Alignment)))
                    Dim pp As clsProgramParameterToolbar = Nothing
                    Dim visible As Boolean = pts.Visibility
                    ' A toolbar program parameter, when one exists for this strip, overrides the
                    ' visibility stored in the profile.
                    If ProgramParameterToolbarList.ContainsKey(pts.UniqueName) Then
                        pp = CType(ProgramParameterToolbarList(pts.UniqueName), clsProgramParameterToolbar)
                    End If
                    If pp IsNot Nothing Then
                        visible = CBool(pp.Value)
                    End If
                    ts.Visible = visible
                    ' Row is 1-based and is turned into a Y offset using this strip's own height.
                    ' For example, Row 3 with a height of 25 gives Y = 50, and Row 1 gives Y = 0.
                    tsp.Join(ts, pts.Position, ts.Height * (pts.Row - 1))
                    ' Removing the placed strip leaves only the strips the profile did not
                    ' mention, which the block below places.
                    actc.Remove(pts.UniqueName)
                End If
            Next

            ' Leftover strips are placed side by side starting at the right edge of the top
            ' panel's first row.
            If actc.Count > 0 Then
                Dim maxx As Integer = 0
                ' maxx becomes the largest X plus width in row 0. For example, strips at X=0 with
                ' width 100 and X=100 with width 80 give maxx = 180, so the first leftover joins
                ' at 180 and the next at 180 plus its width. With no rows, placement starts at 0.
                If (ToolStripPanelTop.Rows.Length > 0) Then
                    For Each tls As System.Windows.Forms.ToolStrip In ToolStripPanelTop.Rows(0).Controls
                        Dim thisToolsStripAreaX = tls.Location.X + tls.Size.Width
                        If (maxx < thisToolsStripAreaX) Then
                            maxx = thisToolsStripAreaX
                        End If
                    Next
                End If
                For Each kvp As KeyValuePair(Of String, ToolStrip) In actc
                    ToolStripPanelTop.Join(kvp.Value, maxx, 0)
                    maxx += kvp.Value.Width
                Next
            End If
        End SyncLock
    End Sub

#Region "ProjectToolbar"
    ' The toolbar that the Create...Toolbar methods are filling.
    Private currentToolstrip As ToolStrip

    ''' <summary>
    ''' New and Save are enabled only when m_UserRoleFlag(3) is set, while Open and Print are always
    ''' enabled. The profiles drop-down gets its items only when it opens. After add-ins are asked
    ''' to update the project menu type, UpdateProjectToolbar sets the drop-down's initial state.
    ''' </summary>
    Private Sub CreateProjectToolbar()
        currentToolstrip = CreateToolstrip(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_PROJECT.ToString, "ToolbarProject", m_Language.GetString("ToolbarProject", "Project"))

        ' The button reuses mnNew_Click, so the toolbar and the File menu run the same action. The
        ' Open, Save and Print buttons do the same with their menu handlers.
        ToolbarItemNew = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_NEW), AddressOf mnNew_Click)
        ToolbarItemNew.ToolTipText = m_Language.GetString("mnProjectNewText")
        AddButton("ToolbarItemNew", ToolbarItemNew)
        ToolbarItemNew.Enabled = m_UserRoleFlag(3)
        currentToolstrip.Items.Add(ToolbarItemNew)

        ToolbarItemOpen = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_OPEN), AddressOf mnOpen_Click)
        ToolbarItemOpen.ToolTipText = m_Language.GetString("mnProjectOpenText")
        AddButton("ToolbarItemOpen", ToolbarItemOpen)
        ToolbarItemOpen.Enabled = True
        currentToolstrip.Items.Add(ToolbarItemOpen)

        ToolbarItemSave = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_SAVE), AddressOf mnSave_Click)
        ToolbarItemSave.ToolTipText = m_Language.GetString("mnProjectSaveText")
        AddButton("ToolbarItemSave", ToolbarItemSave)
        ToolbarItemSave.Enabled = m_UserRoleFlag(3)
        currentToolstrip.Items.Add(ToolbarItemSave)

        ToolbarItemPrint = New ToolStripButton(Nothing, imgIcons16.Images(C_IMAGEINDEX_PRINT), AddressOf mnPrint_Click)
        ToolbarItemPrint.ToolTipText = m_Language.GetString("mnProjectPrintText")
        AddButton("ToolbarItemPrint", ToolbarItemPrint)
        ToolbarItemPrint.Enabled = True
        currentToolstrip.Items.Add(ToolbarItemPrint)

        currentToolstrip.Items.Add(New ToolStripSeparator())
        ' The drop-down has no click handler of its own; tbProfile1_DropDownOpening fills its list
        ' each time it opens.
        ToolbarItemProfiles = New ToolStripDropDownButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_PROFILE))
        AddHandler ToolbarItemProfiles.DropDownOpening, AddressOf tbProfile1_DropDownOpening
        ToolbarItemProfiles.ToolTipText = m_Language.GetString("mnProjectProfileText")
        AddButton("ToolbarItemProfiles", ToolbarItemProfiles)
        ToolbarItemProfiles.Enabled = True
        currentToolstrip.Items.Add(ToolbarItemProfiles)


        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_PROJECT)
        UpdateProjectToolbar()

    End Sub

    ''' <summary>
    ''' The drop-down lists only non-default profiles, so it is disabled when there are none.
    ''' </summary>
    Private Sub UpdateProjectToolbar()
        ToolbarItemProfiles.Enabled = ProfileCol.NonDefaultProfilesCount > 0
    End Sub

    ''' <summary>
    ''' Rebuilds the profile list on each opening. ProfileCol is walked from 1 to Count, and default
    ''' profiles are skipped without using up a number. At most ten entries are shown, numbered 1 to
    ''' 10, and each carries its profile name in Tag for mnProfileN_Click. With 12 non-default
    ''' profiles, ten entries appear, then a separator and an entry that opens mnProfileLoad_Click.
    ''' Exceptions are shown through PWDebug and not passed on.
    ''' </summary>
    Private Sub tbProfile1_DropDownOpening(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()

            ' Clearing first keeps entries from piling up over repeated openings.
            ToolbarItemProfiles.DropDownItems.Clear()

            Dim i As Integer = ProfileCol.Count
            Dim tbi As ToolStripItem
            Dim cmi As Integer = 0

            For x = 1 To i
                If clsProfileCollection.IsDefaultProfile(ProfileCol.Item(x).Name) = False Then
                    cmi += 1
                    Dim pn As String = ProfileCol.Item(x).Name
                    tbi = ToolbarItemProfiles.DropDownItems.Add(cmi.ToString & "  " & pn, Nothing, AddressOf mnProfileN_Click)
                    tbi.Tag = pn
                    ' Stops after the tenth listed profile; the check below adds the extra entry
                    ' when more exist.
                    If cmi >= 10 Then
                        Exit For
                    End If
                End If
            Next

            If ProfileCol.NonDefaultProfilesCount > 10 Then
                tbi = New ToolStripSeparator()
                ToolbarItemProfiles.DropDownItems.Add(tbi)
                tbi = New ToolStripMenuItem(m_Language.GetString("mnAdditionalProfiles", "&Weitere Profile..."), Nothing, AddressOf mnProfileLoad_Click)
                tbi.Enabled = True
                ToolbarItemProfiles.DropDownItems.Add(tbi)
            End If

            PWDebug.TraceOut(Nothing)
        Catch exc As Exception
            PWDebug.ShowException(exc)
        End Try
    End Sub
#End Region

#Region "ViewToolbar"
    ''' <summary>
    ''' The two view buttons use fixed image indices 9 and 10 and never set Enabled, so they stay
    ''' enabled.
    ''' </summary>
    Private Sub CreateViewToolbar()
        currentToolstrip = CreateToolstrip(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_VIEW.ToString, "ToolbarView", m_Language.GetString("ToolbarView", "View"))

        ToolbarItemProject = New ToolStripButton(Nothing, Me.imgIcons16.Images(9), AddressOf mnProjectWindow_Click)
        ToolbarItemProject.ToolTipText = m_Language.GetString("mnViewProjectText")
        AddButton("ToolbarItemProject", ToolbarItemProject)
        currentToolstrip.Items.Add(ToolbarItemProject)

        ToolbarItemDeviceCatalogue = New ToolStripButton(Nothing, Me.imgIcons16.Images(10), AddressOf mnCatalogue_Click)
        ToolbarItemDeviceCatalogue.ToolTipText = m_Language.GetString("mnCatalougeText")
        AddButton("ToolbarItemDeviceCatalogue", ToolbarItemDeviceCatalogue)
        currentToolstrip.Items.Add(ToolbarItemDeviceCatalogue)

        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_VIEW)
    End Sub

#End Region

#Region "DeviceToolbar"

    ''' <summary>
    ''' All device buttons start disabled. The closing call to UpdateDeviceToolbar with the current
    ''' selection enables whichever ones apply.
    ''' </summary>
    Private Sub CreateDeviceToolbar()


        currentToolstrip = CreateToolstrip(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_DEVICE.ToString, "ToolbarDevice", m_Language.GetString("ToolbarDevice", "Device"))

        ToolbarItemParameter = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_PARAMETER), AddressOf mnDeviceEdit_Click)
        ToolbarItemParameter.ToolTipText = m_Language.GetString("mnDeviceEditText")
        AddButton("ToolbarItemParameter", ToolbarItemParameter)
        ToolbarItemParameter.Enabled = False
        currentToolstrip.Items.Add(ToolbarItemParameter)

        ToolbarItemReaddevice = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_READDEVICE), AddressOf mnDeviceUpload_Click)
        ToolbarItemReaddevice.ToolTipText = m_Language.GetString("mnDeviceUploadText")
        AddButton("ToolbarItemReaddevice", ToolbarItemReaddevice)
        ToolbarItemReaddevice.Enabled = False
        currentToolstrip.Items.Add(ToolbarItemReaddevice)

        ToolbarItemWritedevice = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_WRITEDEVICE), AddressOf mnDeviceDownload_Click)
        ToolbarItemWritedevice.ToolTipText = m_Language.GetString("mnDeviceDownloadText")
        AddButton("ToolbarItemWritedevice", ToolbarItemWritedevice)
        ToolbarItemWritedevice.Enabled = False
        currentToolstrip.Items.Add(ToolbarItemWritedevice)

        currentToolstrip.Items.Add(New ToolStripSeparator())

        ProjToolbarItemAdd = New ToolStripButton(Nothing, Me.imgIcons16.Images(11), AddressOf mnProjAdd_Click)
        ProjToolbarItemAdd.ToolTipText = m_Language.GetString("mnProjectAddDeviceText")
        AddButton("ProjToolbarItemAdd", ProjToolbarItemAdd)
        ProjToolbarItemAdd.Enabled = False
        currentToolstrip.Items.Add(ProjToolbarItemAdd)

        ProjToolbarItemDelete = New ToolStripButton(Nothing, Me.imgIcons16.Images(C_IMAGEINDEX_DELETEDEVICE), AddressOf mnProjDelete_Click)
        ProjToolbarItemDelete.ToolTipText = m_Language.GetString("mnRemoveDevice")
        AddButton("ProjToolbarItemDelete", ProjToolbarItemDelete)
        ProjToolbarItemDelete.Enabled = False
        currentToolstrip.Items.Add(ProjToolbarItemDelete)

        ProjToolbarItemConnect = New ToolStripButton(Nothing, imgIcons16.Images(C_IMAGEINDEX_CONNECT), AddressOf mnProjConnect_Click)
        ProjToolbarItemConnect.ToolTipText = m_Language.GetString("mnProjectConnectText")
        AddButton("ProjToolbarItemConnect", ProjToolbarItemConnect)
        ProjToolbarItemConnect.Enabled = False
        currentToolstrip.Items.Add(ProjToolbarItemConnect)

        ProjToolbarItemDisconnect = New ToolStripButton(Nothing, imgIcons16.Images(C_IMAGEINDEX_DISCONNECT), AddressOf mnProjDisconnect_Click)
        ProjToolbarItemDisconnect.ToolTipText = m_Language.GetString("mnProjectDisconnectText")
        AddButton("ProjToolbarItemDisconnect", ProjToolbarItemDisconnect)
        ProjToolbarItemDisconnect.Enabled = False
        currentToolstrip.Items.Add(ProjToolbarItemDisconnect)

        currentToolstrip.Items.Add(New ToolStripSeparator())

        ProjToolbarItemDiagnosisScan = New ToolStripButton(Nothing, imgIcons16.Images(C_IMAGEINDEX_DIAGNOSISSCAN), AddressOf mnProjDiagnoseScan_Click)
        ProjToolbarItemDiagnosisScan.ToolTipText = m_Language.GetString("mnProjectDiagnose")
        AddButton("ProjToolbarItemDiagnosisScan", ProjToolbarItemDiagnosisScan)
        ProjToolbarItemDiagnosisScan.Enabled = False
        currentToolstrip.Items.Add(ProjToolbarItemDiagnosisScan)


        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_DEVICE)
        UpdateDeviceToolbar(SOLRIREL.SelectedProjectNode)

    End Sub

    ''' <summary>
    ''' Sets the device buttons from the node passed in, but only when it is the kernel's current
    ''' selection. A call for any other node returns at once and leaves every button as it was. With
    ''' no selection, the node passed in is ignored and the whole-project rules apply. Read and
    ''' Write need a node whose catalogue object supports the upload or download use case, plus role
    ''' flag 0 or 2. Add and Delete also need flag 3.
    ''' </summary>
    Private Sub UpdateDeviceToolbar(ByVal projectnode As JALREFEN.Interfaces.IQuaneVelProjectNode)
        Dim selectednode As Interfaces.IQuaneVelProjectNode = Nothing
        Dim isnull As Boolean
        Dim enable As Boolean
        Dim catobj As Interfaces.IQuaneVelCatalogueNode = Nothing
        Dim alreadyconnected As Boolean

        Dim kernel = SOLRIREL
        If kernel IsNot Nothing Then
            selectednode = kernel.SelectedProjectNode
        End If
        If selectednode IsNot Nothing Then
            If projectnode IsNot selectednode Then
                Exit Sub
            End If
        Else
            ' With no selection in the kernel, the argument is dropped, so a stale node cannot
            ' enable node-only buttons.
            projectnode = Nothing
        End If
        isnull = (projectnode Is Nothing)
        If (isnull = False) Then
            catobj = projectnode.CatalogueObject
        End If

        enable = False
        ' Parameter editing needs only a node, with no catalogue or role check.
        ToolbarItemParameter.Enabled = Not isnull

        If isnull = False And catobj IsNot Nothing Then
            enable = catobj.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_DOWNLOAD)
        End If

        ' For example, a selected node whose catalogue supports download still leaves Write
        ' disabled when m_UserRoleFlag(2) is False.
        ToolbarItemWritedevice.Enabled = Not isnull And enable And m_UserRoleFlag(2)

        enable = False
        If isnull = False And catobj IsNot Nothing Then
            enable = catobj.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_UPLOAD)
        End If

        ToolbarItemReaddevice.Enabled = Not isnull And enable And m_UserRoleFlag(0)

        enable = False
        ' With no node selected, Add depends only on role flag 3. With a node, its catalogue must
        ' list at least one supported protocol; a missing or empty list disables it.
        If projectnode Is Nothing Then
            enable = True
        ElseIf catobj IsNot Nothing Then
            Dim sp = catobj.SupportedProtocols
            If sp IsNot Nothing Then
                If sp.Count > 0 Then
                    enable = True
                End If
            End If
        End If

        ProjToolbarItemAdd.Enabled = enable And m_UserRoleFlag(3)

        ' Delete needs a selected node whose catalogue supports the visible use case; with no node
        ' it is always off.
        If projectnode Is Nothing Then
            enable = False
        Else
            If catobj IsNot Nothing Then
                enable = catobj.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_VISIBLE)
            Else
                enable = False
            End If
        End If

        ProjToolbarItemDelete.Enabled = enable And m_UserRoleFlag(3)

        alreadyconnected = False
        enable = True
        ' Whole-project case: Connect or Disconnect is possible only when the project has at least
        ' one node, and the project counts as connected if any node is online or offline
        ' connected.
        If projectnode Is Nothing Then
            Dim nodecol As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelProjectNode) = Nothing

            alreadyconnected = False
            If SOLRIREL IsNot Nothing AndAlso SOLRIREL.Project IsNot Nothing Then
                nodecol = SOLRIREL.Project.Collection
            End If
            If nodecol Is Nothing Then
                enable = False
            ElseIf nodecol.Count = 0 Then
                enable = False
            Else
                For Each node In nodecol
                    ' A Nothing entry ends the scan, so nodes after it are not checked.
                    If node Is Nothing Then
                        Exit For
                    End If
                    If node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE Then
                        alreadyconnected = True
                        Exit For
                    End If
                Next
            End If

        Else
            ' With a node selected, only that node's own online state counts, and the catalogue's
            ' connect use case decides whether either button is possible.
            If (projectnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or projectnode.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE) Then
                alreadyconnected = True
            End If
            If (catobj IsNot Nothing) Then
                enable = catobj.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_CONNECT)
            Else
                enable = False
            End If
        End If

        ' Connect and Disconnect are mutually exclusive. For example, with no selection and one
        ' node connected offline, Disconnect is enabled and Connect is not.
        ProjToolbarItemConnect.Enabled = (Not alreadyconnected) And enable

        ProjToolbarItemDisconnect.Enabled = alreadyconnected And enable

        ' Diagnosis scanning follows the whole project, not the selection; it is enabled whenever
        ' any node is connected.
        ProjToolbarItemDiagnosisScan.Enabled = Me.IsAtLeastOneNodeConnected()


    End Sub

    ''' <summary>
    ''' Returns True when any node in the kernel's project is connected online or offline. The ByRef
    ''' argument becomes True whenever the project holds at least one node, connected or not.
    ''' Without a kernel or project, both results are False. Like the scan above, a Nothing entry
    ''' stops the walk.
    ''' </summary>
    Public Function IsAtLeastOneNodeConnected(Optional ByRef connectpossible As Boolean = False) As Boolean
        Dim connected As Boolean = False
        Dim nodecol As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelProjectNode) = Nothing

        ' Reset before any test, so the caller's variable is overwritten on every path.
        connectpossible = False
        If SOLRIREL IsNot Nothing AndAlso SOLRIREL.Project IsNot Nothing Then
            nodecol = SOLRIREL.Project.Collection
        End If
        If nodecol IsNot Nothing Then
            If nodecol.Count > 0 Then
                connectpossible = True
            End If
            For Each node As JALREFEN.Interfaces.IQuaneVelProjectNode In nodecol
                If node Is Nothing Then
                    Exit For
                End If
                If node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or node.OnlineState = JALREFEN.Enumerations.QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE Then
                    connected = True
                    Exit For
                End If
            Next
        End If
        Return connected
    End Function
#End Region

#Region "MenuProc"

    ''' <summary>
    ''' Passes img through imgIcons16 to get a copy at that list's image size, with the list's
    ''' transparent color applied. The image is added at the end, read back and removed again, so
    ''' the existing indices and the list's contents are unchanged afterwards. Returns Nothing if
    ''' the add yields no index or an exception is raised and shown.
    ''' </summary>
    Public Function FormatImage(ByRef img As System.Drawing.Image) As System.Drawing.Image
        Dim newimage As System.Drawing.Image = Nothing
        Try
            PWDebug.TraceIn()

            Dim retcol As ImageList.ImageCollection = imgIcons16.Images
            Dim indexb As Integer = retcol.Add(img, imgIcons16.TransparentColor)
            If (indexb >= 0) Then
                newimage = retcol(indexb)
                retcol.RemoveAt(indexb)
            End If

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
        Return newimage
    End Function

    ''' <summary>
    ''' Replaces m_MenuCol with an empty collection, so the AddMenu calls made by the Create...Menu
    ''' methods below fill a fresh registry; any AddMenu before this call would have no collection
    ''' to add to.
    ''' </summary>
    Public Sub SetupMenus()
        m_MenuCol = New clsCollection

        Me.m_MainMenuUniqueName = modToolStrip.BuildUniqueName("{D68A3662-A219-4166-856C-E582C163819E}", JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_MENU_FILE, "")

        CreateFileMenu()
        CreateEditMenu()
        CreateViewMenu()
        CreateProjectMenu()
        CreateDeviceMenu()

        CreateExtrasMenu()
        CreateWindowMenu()
        CreateHelpMenu()

    End Sub

    ''' <summary>
    ''' Asks every add-in to refresh its entries for the file, extras, view, project and device menu
    ''' types.
    ''' </summary>
    Private Sub UpdateAddinMenus()
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_FILE)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_FILE)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_EXTRAS)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_EXTRAS)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_VIEW)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_PROJECT)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_VIEW)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_DEVICE)
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_PROJECT)
    End Sub

    ''' <summary>
    ''' Passes the menu type to each add-in in ADDINCol with Nothing as the second argument; an
    ''' empty ADDINCol makes this a no-op.
    ''' </summary>
    Friend Sub UpdateAddinMenu(ByVal typ As Enumerations.QuaneVelEnumMenuTyp)
        For Each obj In ADDINCol
            obj.UpdateMenu(typ, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Records the item under its name together with its Text at registration time as defvalue, so
    ''' the caption given at creation is kept as the default next to the item.
    ''' </summary>
    Private Sub AddMenu(ByVal name As String, ByVal menu As ToolStripMenuItem)
        Dim md As MENU_DESC
        md.name = name
        md.menu = menu
        md.defvalue = menu.Text
        m_MenuCol.Add(md, Nothing, Nothing, Nothing)
    End Sub
#End Region


    Friend Sub CloseMenu()
    End Sub

    ''' <summary>
    ''' Uses the manager render mode so the menu follows the ToolStripManager renderer, and opens it
    ''' at the current mouse position in screen coordinates.
    ''' </summary>
    Private Sub ShowContextMenu(ByVal contextmenu As System.Windows.Forms.ContextMenuStrip)
        contextmenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        contextmenu.Show(System.Windows.Forms.Cursor.Position)
    End Sub

#Region "FileMenu"

    ''' <summary>
    ''' Items are added in display order: New, Open, Open Template and Close, a separator, then
    ''' Save, Save As and Save Template. Next come the add-in update for the file menu type, a
    ''' separator, five hidden recent-file slots, a hidden separator and Exit. New and Save depend
    ''' on role flag 3, Save As and Save Template on flag 2.
    ''' </summary>
    Sub CreateFileMenu()
        mnFile = New ToolStripMenuItem("&Datei")
        AddMenu("mnFile", mnFile)
        Me.stripMenu.Items.Add(mnFile)

        mnNew = New ToolStripMenuItem("&Neu", Me.imgIcons16.Images(C_IMAGEINDEX_NEW), AddressOf mnNew_Click, System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N)
        ' Set again: under Mono the constructor with shortcut keys leaves ShortcutKeys at None.
        mnNew.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N
        AddMenu("mnNew", mnNew)
        mnNew.Enabled = m_UserRoleFlag(3)
        mnFile.DropDownItems.Add(mnNew)

        mnOpen = New ToolStripMenuItem("&Öffnen", Me.imgIcons16.Images(C_IMAGEINDEX_OPEN), AddressOf mnOpen_Click, System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O)
        mnOpen.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O
        AddMenu("mnOpen", mnOpen)
        mnOpen.Enabled = True
        mnFile.DropDownItems.Add(mnOpen)

        mnOpenTemplate = New ToolStripMenuItem("&Vorlage öffnen", Nothing, AddressOf mnOpenTemplate_Click)
        AddMenu("mnOpenTemplate", mnOpenTemplate)
        mnOpenTemplate.Enabled = True
        mnFile.DropDownItems.Add(mnOpenTemplate)

        mnClose = New ToolStripMenuItem("Sch&ließen", Nothing, AddressOf mnClose_Click)
        AddMenu("mnClose", mnClose)
        mnFile.DropDownItems.Add(mnClose)

        mnFile.DropDownItems.Add(New ToolStripSeparator())

        mnSave = New ToolStripMenuItem("&Speichern", Me.imgIcons16.Images(C_IMAGEINDEX_SAVE), AddressOf mnSave_Click, System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S)
        mnSave.ShortcutKeys = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S
        AddMenu("mnSave", mnSave)
        mnSave.Enabled = m_UserRoleFlag(3)
        mnFile.DropDownItems.Add(mnSave)

        mnSaveAs = New ToolStripMenuItem("Speichern &unter", Nothing, AddressOf mnSaveAs_Click)
        AddMenu("mnSaveAs", mnSaveAs)
        mnSaveAs.Enabled = m_UserRoleFlag(2)
        mnFile.DropDownItems.Add(mnSaveAs)

        mnSaveTemplate = New ToolStripMenuItem("als Vor&lage speichern", Nothing, AddressOf mnSaveTemplate_Click)
        AddMenu("mnSaveTemplate", mnSaveTemplate)
        mnSaveTemplate.Enabled = m_UserRoleFlag(2)
        mnFile.DropDownItems.Add(mnSaveTemplate)

        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_MENU_FILE)

        Me.mnFile.DropDownItems.Add(New ToolStripSeparator())

        Dim i As Integer
        For i = 1 To 5
            ' Slots 1 to 5 start empty and hidden and share mnFiles_Click; UpdateRecentFiles later
            ' sets their captions and shows the ones in use.
            mnRecentFiles(i) = New ToolStripMenuItem("", Nothing, AddressOf mnFiles_Click)
            mnRecentFiles(i).Visible = False
            mnFile.DropDownItems.Add(mnRecentFiles(i))
        Next i

        mnRecentFilesSep = New ToolStripSeparator()
        ' This separator stays hidden until at least one recent file exists.
        mnRecentFilesSep.Visible = False
        mnFile.DropDownItems.Add(mnRecentFilesSep)

        mnExit = New ToolStripMenuItem("Be&enden", Nothing, AddressOf mnExit_Click)
        AddMenu("mnExit", mnExit)
        mnFile.DropDownItems.Add(mnExit)

    End Sub

    ''' <summary>
    ''' Keeps the most recent file in slot 1 without duplicates. Empty names and files whose
    ''' extension, upper-cased with the invariant culture, is TP6 or TP5 are ignored. A file already
    ''' in the list is first removed by shifting the later slots up and clearing slot 5. Then every
    ''' slot shifts down one and the file goes into slot 1. For example, A,B,C,"","" plus B gives
    ''' A,C,"","","" and then B,A,C,"","". On a full list, the old slot 5 entry is dropped.
    ''' </summary>
    Private Sub AddToRecentFiles(ByVal file As String)
        Dim x As Long, i As Long
        Dim ext As String
        Dim cont As Boolean

        'ignore non existing projects
        If file = "" Then Exit Sub

        ext = clsFile.GetExtension(file).ToUpper(System.Globalization.CultureInfo.InvariantCulture)
        cont = (ext = "TP6") Or (ext = "TP5")

        If cont Then Exit Sub

        ' Only the first match is removed; the list holds no duplicates as long as entries are
        ' only added here.
        For x = 1 To 5
            If file = m_RecentFiles(x) Then
                'ist schon in der Liste enthalten

                'verschieben
                For i = x To 4
                    m_RecentFiles(i) = m_RecentFiles(i + 1)
                Next i
                m_RecentFiles(5) = "" 'selbiges ist Loeschen
                Exit For
            End If
        Next x

        'insert at the first place
        For x = 5 To 2 Step -1
            m_RecentFiles(x) = m_RecentFiles(x - 1)
        Next x
        m_RecentFiles(1) = file

        'jetzt koennen die einzelnen Menues angezeigt werden
        UpdateRecentFiles()

    End Sub

    ''' <summary>
    ''' Rewrites the visibility of every slot on each call, so a slot that became empty is hidden
    ''' again. The separator shows when at least one slot has a file.
    ''' </summary>
    Private Sub UpdateRecentFiles()
        Dim x As Integer
        Dim isnothingset As Boolean = False
        Dim cap As String
        Dim show As Boolean = False

        For x = 1 To 5
            cap = m_RecentFiles(x)
            ' Str returns a positive number with a leading space, for example " 3", and LTrim
            ' removes it, so the caption starts with "&3 " and the digit becomes the access key.
            If (Not (cap = "")) Then
                show = True
                isnothingset = True
                ' The caption is "&n " plus the first 12 characters of the
                ' folder, " ... \" and the file name. Mid returns the whole folder when it is
                ' shorter.
                mnRecentFiles(x).Text = "&" & LTrim(Str(x)) & " " & Mid(PWUtil5.clsFile.GetPath(cap), 1, 12) & " ... \" & PWUtil5.clsFile.StripPath(cap)
            Else
                isnothingset = False
            End If
            mnRecentFiles(x).Visible = isnothingset
        Next x

        mnRecentFilesSep.Visible = show

    End Sub

    ''' <summary>
    ''' Starts a new project under a freshly generated GUID with an empty second argument and the
    ''' ask save mode. Exceptions are shown through PWDebug and not passed on.
    ''' </summary>
    Private Sub mnNew_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()

            PWPO.Action.NewProject(clsGuid.GetGuid(False), "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK)

            PWDebug.TraceOut()
        Catch exc As Exception
            PWDebug.ShowException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Closing makes the same call as New, so the current project is replaced by a new empty one
    ''' under a fresh GUID.
    ''' </summary>
    Private Sub mnClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()

            PWPO.Action.NewProject(clsGuid.GetGuid(False), "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK)

            PWDebug.TraceOut()
        Catch exc As Exception
            PWDebug.ShowException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Exit runs through HandleCloseApp rather than closing the form directly.
    ''' </summary>
    Private Sub mnExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        HandleCloseApp()
    End Sub
#End Region
End Class
End Namespace
