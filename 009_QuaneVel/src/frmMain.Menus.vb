' Builds the main window's Edit, View, Project and Device menus and handles their clicks and
' drop-down openings. File commands go to asynchronous Begin calls on SOLRIRELAction, and each
' call gets a fresh value from clsGuid.GetGuid. Clipboard commands go through PWPO.Action. Toolbar
' and status bar choices are stored as program parameters and then applied through
' ValidateProgamParameterUpdate. The Create methods assign the menu item fields, so they must run
' before UpdateProjectMenu, ResetDeviceMenu or any handler that touches those items. Role-based
' enabling reads m_UserRoleFlag, and the dynamic profile entries are tracked in m_ProfileListCol
' between openings.
#Region "Imports"
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.TabAlignment
Imports JALREFEN
Imports JALREFEN.Interfaces

#End Region

Namespace QuaneVel
Partial Friend Class frmMain
    Inherits PWUtil5.frmBaseForm
    Implements JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor, PWUtil5.IPWLanguage

#Region " Windows Form Designer generated code "

#End Region

#Region "Local variables"

#End Region

#Region "Common"

#Region "File Menu"
    ''' <summary>
    ''' Shared handler for the recent-file items. It finds which item raised the event and opens the
    ''' file at the same position in m_RecentFiles.
    ''' </summary>
    Private Sub mnFiles_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            ' The timer is handed to TraceOut so the trace can record how long the handler ran,
            ' including the call that starts the open.
            Dim ProcessTime As New PWUtil5.clsTimeMeasure
            PWUtil5.PWDebug.TraceIn()

            Dim entryIndex As Long
            Dim FilenumberToLoad As Long = 0
            ' The match is by reference against mnRecentFiles entries 1 to 5. For example, if the
            ' sender is mnRecentFiles(3), FilenumberToLoad becomes 3 and m_RecentFiles(3) is
            ' opened.
            For entryIndex = 1 To 5 Step 1 'IdxNmax 
                'Test all MRU files
                If eventSender Is mnRecentFiles(entryIndex) Then
                    FilenumberToLoad = entryIndex
                    Exit For
                End If
            Next

            ' Zero means the sender was none of the five recent-file items, and in that case
            ' nothing is opened.
            If FilenumberToLoad > 0 Then
                'open file id!
                SOLRIRELAction.BeginOpenProject(PWUtil5.clsGuid.GetGuid, m_RecentFiles(FilenumberToLoad), JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK_NO_STATEDIALOG, Nothing, Nothing)
            End If
            PWUtil5.PWDebug.TraceOut(ProcessTime)
        Catch ex As Exception
            ' Like every handler here that has a Try block, errors are shown through ShowException
            ' instead of escaping the event handler.
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Opens a project without a preset path. This is the same call the recent-file handler
            ' makes, but with an empty string in place of a stored file name.
            Call SOLRIRELAction.BeginOpenProject(PWUtil5.clsGuid.GetGuid, "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK_NO_STATEDIALOG, Nothing, Nothing)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnOpenTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Same pattern as mnOpen_Click, but it starts the template open path.
            SOLRIRELAction.BeginOpenTemplate(PWUtil5.clsGuid.GetGuid, "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK_NO_STATEDIALOG, Nothing, Nothing)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Passes the current project name, where Save As passes an empty string. If
            ' SOLRIREL.Project is Nothing, reading Name throws and the exception is shown by the
            ' Catch block.
            SOLRIRELAction.BeginSaveProject(PWUtil5.clsGuid.GetGuid, SOLRIREL.Project.Name, False, Nothing, Nothing)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnSaveTemplate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Starts a template save with an empty name. Unlike the project saves, it has no
            ' save-mode or flag argument.
            SOLRIRELAction.BeginSaveTemplate(PWUtil5.clsGuid.GetGuid, "", Nothing, Nothing)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Same call as mnSave_Click except for the empty name argument.
            SOLRIRELAction.BeginSaveProject(PWUtil5.clsGuid.GetGuid, "", False, Nothing, Nothing)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub
#End Region

#Region "Edit Menu"

    ''' <summary>
    ''' Adds the Edit menu to stripMenu. Undo and Redo get no click handler and are hidden, so only
    ''' Cut, Copy and Paste can be seen.
    ''' </summary>
    Private Sub CreateEditMenu()
        ' Nothing in this method sets this flag, so it stays False, and every And below evaluates
        ' to False whatever the role flag holds.
        Dim DebugProjectState As Boolean = False

        mnEdit = New ToolStripMenuItem("&Bearbeiten")
        ' Every item is registered through AddMenu under its field name, next to adding it to its
        ' parent menu.
        AddMenu("mnEdit", mnEdit)
        stripMenu.Items.Add(mnEdit)

        mnUndo = New ToolStripMenuItem("&Rückgängig")
        AddMenu("mnUndo", mnUndo)
        ' Undo and Redo are gated on role flag 2, while Cut, Copy and Paste are gated on role flag
        ' 3.
        mnUndo.Enabled = m_UserRoleFlag(2) And DebugProjectState
        mnUndo.Visible = False
        mnEdit.DropDownItems.Add(mnUndo)

        mnRedo = New ToolStripMenuItem("&Wiederholen")
        AddMenu("mnRedo", mnRedo)
        mnRedo.Enabled = m_UserRoleFlag(2) And DebugProjectState
        mnRedo.Visible = False
        mnEdit.DropDownItems.Add(mnRedo)

        mnCut = New ToolStripMenuItem("&Ausschneiden", Nothing, AddressOf mnCut_Click)
        AddMenu("mnCut", mnCut)
        mnCut.Enabled = m_UserRoleFlag(3) And DebugProjectState
        mnEdit.DropDownItems.Add(mnCut)

        mnCopy = New ToolStripMenuItem("&Kopieren", Nothing, AddressOf mnCopy_Click)
        AddMenu("mnCopy", mnCopy)
        mnCopy.Enabled = m_UserRoleFlag(3) And DebugProjectState
        mnEdit.DropDownItems.Add(mnCopy)

        mnPaste = New ToolStripMenuItem("&Einfügen", Nothing, AddressOf mnPaste_Click)
        AddMenu("mnPaste", mnPaste)
        mnPaste.Enabled = m_UserRoleFlag(3) And DebugProjectState
        mnEdit.DropDownItems.Add(mnPaste)

    End Sub

    ''' <summary>
    ''' Pastes by passing both the selected project node and the selected clipboard node to
    ''' PWPO.Action, which decides where the copy goes.
    ''' </summary>
    Private Sub mnPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()
            PWPO.Action.ProjectAddClipboardNode(PWUtil5.clsGuid.GetGuid, SOLRIREL.SelectedProjectNode, SOLRIREL.SelectedClipboardNode)
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            'Add device to clipboard
            PWPO.Action.ClipboardAddProjectNode(PWUtil5.clsGuid.GetGuid, SOLRIREL.SelectedProjectNode)
            ' Copy leaves the project unchanged. Only Cut removes the node afterwards.
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cut is copy followed by delete. The device is removed only after the clipboard accepted it.
    ''' </summary>
    Private Sub mnCut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            'Get selected device
            Dim Node As JALREFEN.Interfaces.IQuaneVelProjectNode = SOLRIREL.SelectedProjectNode
            ' With no selected node, nothing is copied or deleted.
            If Node IsNot Nothing Then
                'Add device to clipboard
                Dim res As String = PWPO.Action.ClipboardAddProjectNode(PWUtil5.clsGuid.GetGuid, Node)
                'If add to clipboard successful
                If res <> "" Then
                    'Delete device
                    DeleteDevice(Node, False)
                End If
            End If
            ' The False argument passed to DeleteDevice above is left exactly as this handler sets
            ' it.
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub
#End Region

#Region "View Menu"

    ''' <summary>
    ''' Adds the View menu with the toolbar list, the status bar toggle, and the project and
    ''' catalogue windows. It then lets add-ins append their View entries.
    ''' </summary>
    Private Sub CreateViewMenu()
        Dim RegistryPath As String = QuaneVelSystemInformation.LocalMachineRegistryPath

        mnView = New ToolStripMenuItem("&Ansicht")
        AddMenu("mnView", mnView)
        stripMenu.Items.Add(mnView)

        mnToolbars = New ToolStripMenuItem("&Symbolleisten")
        ' The toolbar submenu is rebuilt each time it opens, so the separator added below is
        ' cleared on the first opening.
        AddHandler mnToolbars.DropDownOpening, AddressOf mnToolbars_DropDownOpening
        AddMenu("mnToolbars", mnToolbars)
        mnView.DropDownItems.Add(mnToolbars)
        mnToolbars.DropDownItems.Add(New ToolStripSeparator)

        'menu item status bar
        mnStatusBar = New ToolStripMenuItem("Stat&usleiste", Nothing, AddressOf mnStatusBar_Click)
        AddMenu("mnStatusBar", mnStatusBar)
        ' At creation both the check mark and the status strip's visibility follow the stored
        ' parameter.
        mnStatusBar.Checked = ProgramParameterShowStatusbar.Value
        stripStatus.Visible = ProgramParameterShowStatusbar.Value
        mnView.DropDownItems.Add(mnStatusBar)

        mnProjectWindow = New ToolStripMenuItem("&Projektfenster", imgIcons16.Images(C_IMAGEINDEX_PROJECT), AddressOf mnProjectWindow_Click, Keys.F2)
        ' Set again: under Mono the constructor with shortcut keys leaves ShortcutKeys at None.
        mnProjectWindow.ShortcutKeys = Keys.F2
        AddMenu("mnProjectWindow", mnProjectWindow)
        mnView.DropDownItems.Add(mnProjectWindow)

        mnCatalogue = New ToolStripMenuItem("&Gerätekatalog", imgIcons16.Images(C_IMAGEINDEX_DEVICECAT), AddressOf mnCatalogue_Click, Keys.F3)
        ' Set again for the same reason given for F2 above.
        mnCatalogue.ShortcutKeys = Keys.F3
        AddMenu("mnCatalogue", mnCatalogue)
        mnView.DropDownItems.Add(mnCatalogue)

        ' Add-in items are appended after the fixed View items.
        UpdateAddinMenu(JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_MENU_VIEW)

    End Sub

    ''' <summary>
    ''' Only the stored parameter is flipped here. The check mark and stripStatus are not touched in
    ''' this method.
    ''' </summary>
    Public Sub mnStatusBar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ProgramParameterShowStatusbar.Value = Not ProgramParameterShowStatusbar.Value

        PWPO.ValidateProgamParameterUpdate()
    End Sub

    ''' <summary>
    ''' Lists every tool strip docked in the four edge panels as a checkable item. The check shows
    ''' whether the strip with that name is currently visible.
    ''' </summary>
    Private Sub mnToolbars_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            Dim alignment As TabAlignment

            PWUtil5.PWDebug.TraceIn()

            ' Clearing first keeps entries from piling up across openings and drops strips that
            ' are no longer docked.
            mnToolbars.DropDownItems.Clear()

            'Test alle Toolbarzonen
            For alignment = TabAlignment.Top To TabAlignment.Right

                ' TabAlignment is used only to walk the four values Top, Bottom, Left and Right,
                ' each mapped to its edge panel.
                Dim toolstripPanel As ToolStripPanel
                If alignment = TabAlignment.Top Then
                    toolstripPanel = Me.ToolStripPanelTop
                ElseIf alignment = TabAlignment.Bottom Then
                    toolstripPanel = Me.ToolStripPanelBottom
                ElseIf alignment = TabAlignment.Left Then
                    toolstripPanel = Me.ToolStripPanelLeft
                Else
                    toolstripPanel = Me.ToolStripPanelRight
                End If
                ' The row loop counts from 1, so the row index is RowNr - 1. An empty panel has
                ' zero rows and adds nothing.
                For RowNr As Integer = 1 To toolstripPanel.Rows.Length
                    For Each C As Control In toolstripPanel.Rows(RowNr - 1).Controls
                        ' A control in a panel row that is not a ToolStrip makes this cast throw,
                        ' and the Catch block then shows the error.
                        Dim SubItem As ToolStrip = CType(C, ToolStrip)
                        'Ignore Menu strip
                        If SubItem IsNot stripMenu Then
                            Dim SubMenu As ToolStripMenuItem
                            Dim Strip As ToolStrip
                            SubMenu = New ToolStripMenuItem(SubItem.Text, Nothing, AddressOf mnToolbar_Click)
                            ' If no strip by that name is found, the item stays unchecked but is
                            ' still listed.
                            Strip = System.Windows.Forms.ToolStripManager.FindToolStrip(SubItem.Name)

                            If Strip IsNot Nothing Then
                                SubMenu.Checked = Strip.Visible
                            End If
                            mnToolbars.DropDownItems.Add(SubMenu)
                            ' The tag holds the strip name, which mnToolbar_Click uses as the key
                            ' into ProgramParameterToolbarList.
                            SubMenu.Tag = SubItem.Name
                        End If
                    Next
                Next
            Next alignment

            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the toolbar parameter named by the clicked item's tag. A name without an entry in
    ''' the list is ignored.
    ''' </summary>
    Public Sub mnToolbar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If TypeOf eventSender Is ToolStripMenuItem Then
            Dim Key As String = CStr(CType(eventSender, ToolStripMenuItem).Tag)
            If modGlobalVariables.ProgramParameterToolbarList.ContainsKey(Key) Then
                Dim ToolbarProgramParameter As clsProgramParameterToolbar
                ToolbarProgramParameter = CType(modGlobalVariables.ProgramParameterToolbarList.Item(Key), clsProgramParameterToolbar)
                ' As with the status bar, only the parameter is flipped here, and
                ' ValidateProgamParameterUpdate is called right after.
                ToolbarProgramParameter.Value = Not ToolbarProgramParameter.Value
                modGlobalVariables.PWPO.ValidateProgamParameterUpdate()
            End If
        End If
    End Sub

    Public Sub mnProjectWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Passes the menu item, a fixed identifier string and the window field on to
        ' ShowStdWindow.
        Call ShowStdWindow(mnProjectWindow, "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}", m_WndProject)
    End Sub

    Public Sub mnCatalogue_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call ShowStdWindow(mnCatalogue, "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}", m_WndDeviceCatalogue)
    End Sub
#End Region

#Region "Project Menu"

    ''' <summary>
    ''' Adds the Project menu with upload, download, device-state scan, print and the profile
    ''' submenu. It then lets add-ins append their Project entries.
    ''' </summary>
    Private Sub CreateProjectMenu()

        mnProject = New ToolStripMenuItem("&Projekt")
        AddMenu("mnProject", mnProject)
        stripMenu.Items.Add(mnProject)

        ' Never assigned here, so it is False. Upload and Download start disabled until
        ' UpdateProjectMenu recomputes them.
        Dim DebugProjectState As Boolean

        mnUpload = New ToolStripMenuItem("&Upload", Nothing, AddressOf mnUpload_Click)
        AddMenu("mnUpload", mnUpload)
        mnUpload.Enabled = DebugProjectState And m_UserRoleFlag(2)
        mnProject.DropDownItems.Add(mnUpload)

        mnDownload = New ToolStripMenuItem("&Download", Nothing, AddressOf mnDownload_Click)
        AddMenu("mnDownload", mnDownload)
        mnDownload.Enabled = DebugProjectState And m_UserRoleFlag(2)
        mnProject.DropDownItems.Add(mnDownload)

        mnGetDeviceStatesCompleteProject = New ToolStripMenuItem("&Get device states for complete project", Nothing, AddressOf mnProjDiagnoseScan_Click)
        AddMenu("mnGetDeviceStatesCompleteProject", mnGetDeviceStatesCompleteProject)
        ' Enabled once, from the connection state at creation time. This method does not refresh
        ' it later.
        mnGetDeviceStatesCompleteProject.Enabled = IsAtLeastOneNodeConnected(False)
        mnProject.DropDownItems.Add(mnGetDeviceStatesCompleteProject)

        mnProject.DropDownItems.Add(New ToolStripSeparator)

        mnPrint = New ToolStripMenuItem("&Drucken", imgIcons16.Images(C_IMAGEINDEX_PRINT), AddressOf mnPrint_Click, Keys.Control Or Keys.P)
        ' Set again after the constructor, as for the F2 and F3 shortcuts in the View menu.
        mnPrint.ShortcutKeys = Keys.Control Or Keys.P
        AddMenu("mnPrint", mnPrint)
        mnPrint.Enabled = True
        mnProject.DropDownItems.Add(mnPrint)

        mnProfile = New ToolStripMenuItem("&Profil", imgIcons16.Images(C_IMAGEINDEX_PROFILE))
        AddMenu("mnProfile", mnProfile)
        mnProfile.Enabled = True
        mnProject.DropDownItems.Add(mnProfile)
        ' Profile names are added each time the submenu opens, after the two fixed items below.
        AddHandler mnProfile.DropDownOpening, AddressOf mnProfile_DropDownOpening

        mnProfileAddModify = New ToolStripMenuItem("&Hinzufügen / Ändern", Nothing, AddressOf mnProfileAddModify_Click)
        AddMenu("mnProfileAddModify", mnProfileAddModify)
        mnProfileAddModify.Enabled = True
        mnProfile.DropDownItems.Add(mnProfileAddModify)

        mnProfileRenameDelete = New ToolStripMenuItem("Umbe&nennen / Löschen", Nothing, AddressOf mnProfileRenameDelete_Click)
        AddMenu("mnProfileRenameDelete", mnProfileRenameDelete)
        mnProfileRenameDelete.Enabled = True
        mnProfile.DropDownItems.Add(mnProfileRenameDelete)

        UpdateAddinMenu(JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_MENU_PROJECT)
    End Sub

    ''' <summary>
    ''' Enables Upload and Download only if role flag 2 is set and some project node's catalogue
    ''' object supports the upload use case. The same check gates both items.
    ''' </summary>
    Private Sub UpdateProjectMenu(ByVal removeflag As Boolean, ByVal projnodeid As String)
        'Enable upload / download if at least one node in the project supports upload / download, i. e. is a device node

        Dim col As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelProjectNode) = Nothing
        Dim uploaddownloadsupport As Boolean = False

        ' With no SOLRIREL, no project, or no collection, col stays Nothing and both items end up
        ' disabled.
        If SOLRIREL IsNot Nothing Then
            Dim proj As JALREFEN.Interfaces.IQuaneVelProject = SOLRIREL.Project
            If proj IsNot Nothing Then
                col = proj.Collection
            End If
        End If

        If col IsNot Nothing Then
            uploaddownloadsupport = False
            For Each prj As JALREFEN.Interfaces.IQuaneVelProjectNode In col
                ' A Nothing entry ends the scan, so nodes after it are not checked.
                If prj Is Nothing Then Exit For
                ' This lets a caller update the menu while a node with that id is still in the
                ' collection. For example, if the only upload-capable node has id "x" and
                ' removeflag is True with projnodeid "x", no support is found and both items are
                ' disabled.
                If removeflag AndAlso projnodeid = prj.Id Then
                    prj = Nothing
                End If
                If prj IsNot Nothing Then
                    Dim catnode As JALREFEN.Interfaces.IQuaneVelCatalogueNode = prj.CatalogueObject
                    ' A node without a catalogue object is skipped, and the scan goes on.
                    If catnode Is Nothing Then Continue For
                    If catnode.UseCaseSupported(JALREFEN.Enumerations.QuaneVelEnumDeviceUseCase.ID_UPLOAD) Then
                        uploaddownloadsupport = True
                        ' The first supporting node settles the result, so the rest of the
                        ' collection is not checked.
                        Exit For
                    End If
                End If
            Next
        End If
        mnUpload.Enabled = m_UserRoleFlag(2) And uploaddownloadsupport
        mnDownload.Enabled = m_UserRoleFlag(2) And uploaddownloadsupport
    End Sub

    Private Sub mnUpload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Both commands pass Nothing for the device argument to modUseCase.
        Call modUseCase.UploadDevice(Nothing)
    End Sub

    'Download sensor data
    Public Sub mnDownload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call modUseCase.DownloadDevice(Nothing, True)
    End Sub

    Private Sub mnPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call modUseCase.PrintProject()
    End Sub

    ''' <summary>
    ''' Rebuilds the dynamic tail of the profile submenu. It lists non-default profiles, numbered
    ''' from 1 and capped at CMENU_PROFILE_MAX_COUNT, and adds a "more profiles" item if there are
    ''' further profiles.
    ''' </summary>
    Private Sub mnProfile_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            Dim Item As System.Windows.Forms.ToolStripItem
            Dim i As Integer
            PWUtil5.PWDebug.TraceIn()

            ' Removes only the items recorded at the last opening, which keeps the two fixed
            ' items. m_ProfileListCol must not be Nothing on the first opening, and it is read
            ' with 1-based indices.
            For i = 1 To m_ProfileListCol.Count
                mnProfile.DropDownItems.Remove(m_ProfileListCol.Item(i))
            Next

            m_ProfileListCol = New PWUtil5.clsCollection
            ' With no non-default profiles, only the fixed items remain and no separator is added.
            If ProfileCol.NonDefaultProfilesCount > 0 Then
                Item = New System.Windows.Forms.ToolStripSeparator
                mnProfile.DropDownItems.Add(Item)
                m_ProfileListCol.Add(Item)
                Dim ProfileNr As Integer = 0
                For i = 1 To ProfileCol.Count
                    ' Default profiles are skipped, and ProfileNr counts only the profiles
                    ' actually listed.
                    If Not clsProfileCollection.IsDefaultProfile(ProfileCol.Item(i).Name) Then
                        ProfileNr = ProfileNr + 1
                        Dim ProfileLabel As String = ProfileCol.Item(i).Name
                        Item = mnProfile.DropDownItems.Add(ProfileNr.ToString & "  " & ProfileLabel, Nothing, AddressOf mnProfileN_Click)

                        ' The tag keeps the bare profile name, without the number prefix, for
                        ' mnProfileN_Click to load.
                        Item.Tag = ProfileLabel
                        m_ProfileListCol.Add(Item)

                        If ProfileNr >= CMENU_PROFILE_MAX_COUNT Then Exit For
                    End If
                Next
                ' For example, if CMENU_PROFILE_MAX_COUNT is 3 and there are five non-default
                ' profiles, items 1 to 3 are listed, then a separator and the "more profiles" item
                ' that opens the load dialog.
                If ProfileCol.NonDefaultProfilesCount > CMENU_PROFILE_MAX_COUNT Then
                    Item = New System.Windows.Forms.ToolStripSeparator
                    mnProfile.DropDownItems.Add(Item)
                    m_ProfileListCol.Add(Item)
                    Item = New ToolStripMenuItem(m_Language.GetString("mnAdditionalProfiles", "&Weitere Profile..."), Nothing, AddressOf mnProfileLoad_Click)
                    Item.Enabled = True
                    mnProfile.DropDownItems.Add(Item)
                    m_ProfileListCol.Add(Item)
                End If
            End If

            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProfileAddModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' The project toolbar is refreshed after the dialog so it reflects any added or
            ' changed profile.
            ProfileCol.OpenAddModifyProfileDlg()
            UpdateProjectToolbar()
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProfileLoad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ProfileCol.OpenLoadProfileDlg()
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProfileRenameDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Refreshes the project toolbar after a rename or delete, as the add/modify handler
            ' does.
            ProfileCol.OpenRenameDeleteProfileDlg()
            UpdateProjectToolbar()
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProfileN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWUtil5.PWDebug.TraceIn()

            ' Loads the profile whose name is stored in the clicked item's tag. The second
            ' argument is passed as an empty string.
            ProfileCol.LoadProfile(CStr(CType(eventSender, System.Windows.Forms.ToolStripItem).Tag), "")
            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

#Region "Device Menu"

    ''' <summary>
    ''' Clears every item under the Device menu, whoever added it.
    ''' </summary>
    Friend Sub ResetDeviceMenu()
        'Remove all items
        mnDevice.DropDownItems.Clear()
    End Sub

    ''' <summary>
    ''' Creates the top-level Device menu with no items. Its DropDownOpening handler is attached
    ''' here.
    ''' </summary>
    Private Sub CreateDeviceMenu()

        mnDevice = New ToolStripMenuItem("&Gerätedaten")
        AddHandler mnDevice.DropDownOpening, AddressOf mnDeviceMain_DropDownOpening
        AddMenu("mnDevice", mnDevice)
        stripMenu.Items.Add(mnDevice)
    End Sub

    ''' <summary>
    ''' Only records the node in m_DeviceMenuNode. No menu items are built in this method.
    ''' </summary>
    Private Sub NewDeviceMenu(ByVal node As JALREFEN.Interfaces.IQuaneVelProjectNode)
        m_DeviceMenuNode = node
    End Sub

#End Region

#End Region

End Class
End Namespace
