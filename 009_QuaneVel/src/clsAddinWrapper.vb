' Finds add-ins listed in the local machine registry, loads and initialises them, and links each
' loaded add-in to the main window's menus and toolbars. FactoryGetAddinDescriptions builds a
' shared, cached descriptor list from two registry sections, and FactoryLoadAddin turns one
' descriptor into a wrapper that subscribes to the add-in's menu-changed event. That event
' rebuilds the add-in's menu or toolbar items on the GUI thread. Each item is tagged with a
' clsAddinMenu, so later rebuilds and UnloadAddin can find and remove exactly this add-in's items,
' and Menu_Click can route clicks back to the add-in. UnloadAddin closes the add-in's windows,
' unloads it, strips its items and removes it from ADDINCol.
Imports System.Collections.ObjectModel
Imports JALREFEN
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel

    ''' <summary>
    ''' Holds one initialised add-in kernel together with its registry descriptor. The shared
    ''' members build the list of descriptors and create instances.
    ''' </summary>
    Public Class clsAddinWrapper
        Inherits clsPWBase

        ''' <summary>
        ''' Stays Nothing until the first call to FactoryGetAddinDescriptions, which fills it once;
        ''' after that every call returns this same dictionary, keyed by add-in id.
        ''' </summary>
        Private Shared m_AddinDescList As Dictionary(Of String, clsAddinDesc) = Nothing
        ''' <summary>
        ''' Lookups compare against Id.ToUpper, so entries must be stored in upper case or they will
        ''' never match.
        ''' </summary>
        Private Shared m_AbandonedAddinIdList As New List(Of String) 'List of Addins (GUIDs) which are abandoned (new installed QuaneVel will delete them)

        ''' <summary>
        ''' Reentrancy guard: it is set while UnloadAddin runs, so a nested unload returns False at
        ''' once and UpdateMenu does not rebuild menus in the middle of teardown.
        ''' </summary>
        Private m_UnloadActive As Boolean = False

        ''' <summary>
        ''' The first pass takes every subsection of PWADDIN under the product's registry path, with
        ''' version 0. The second pass takes vendor add-ins whose id is not already known, keeping
        ''' only those in the accepted version range and the newest entry for each id. Abandoned ids
        ''' are dropped in both passes.
        ''' </summary>
        Public Shared Function FactoryGetAddinDescriptions() As Dictionary(Of String, clsAddinDesc)
            If m_AddinDescList Is Nothing Then
                m_AddinDescList = New Dictionary(Of String, clsAddinDesc)

                '--------check Addins --------------------
                Dim sk As String
                Dim exp As Collection
                Dim i As Integer, entry As clsAddinDesc
                sk = QuaneVelSystemInformation.LocalMachineRegistryPath
                ' A missing key yields Nothing, which is replaced by an empty Collection so the
                ' loops simply run zero times.
                exp = clsRegistry.EnumerateSections(Microsoft.Win32.Registry.LocalMachine, sk & "PWADDIN")
                If exp Is Nothing Then exp = New Collection
                For i = 1 To exp.Count
                    entry = New clsAddinDesc(CStr(exp(i)), sk, CStr(exp(i)), 0, False)
                    If Not m_AbandonedAddinIdList.Contains(entry.Id.ToUpper) Then
                        ' Dictionary.Add throws on a duplicate key, so section names that produce
                        ' the same Id would raise an exception here.
                        m_AddinDescList.Add(entry.Id, entry)
                    End If
                Next

                sk = "Software\QuaneVel\VENDORADDINS"
                exp = clsRegistry.EnumerateSections(Microsoft.Win32.Registry.LocalMachine, sk)
                If exp Is Nothing Then exp = New Collection

                Dim s As String, aVersion() As String
                Dim ver As Long, minver As Long, maxver As Long
                Dim maxverstring As String
                Dim k As Integer
                Dim id As String

                maxverstring = "6.1.0.15"
                aVersion = maxverstring.Split(".")
                maxver = 0
                For i = 0 To 3
                    If i < aVersion.Length Then
                        ' A missing part counts as 0, so "6.1" packs as 6001000000.
                        maxver = maxver * 1000 + Val(aVersion(i))
                    Else
                        maxver = maxver * 1000
                    End If
                Next
                minver = 5
                minver *= 1000
                minver *= 1000
                minver *= 1000

                ' Vendor entries are collected here first, so that two vendor sections with the
                ' same id can be reduced to the newest one before anything reaches the dictionary.
                Dim m_temp_collectionDesc As New clsCollection
                For i = 1 To exp.Count
                    'Prüfen, ob GUID gefunden wurde - REG_MULTI_SZ funktioniert nicht ?!
                    id = CStr(clsRegistry.GetRegValue( _
                             Microsoft.Win32.Registry.LocalMachine, _
                             sk, _
                             CStr(exp(i)), _
                             "Key", _
                             exp(i)))
                    ' Clearing the id makes the abandoned add-in fall through the id check below,
                    ' as if no id had been found.
                    If m_AbandonedAddinIdList.Contains(id.ToUpper) Then id = ""

                    If id <> "" Then

                        ' Ids already registered by the PWADDIN pass win; a vendor entry with the
                        ' same id is ignored.
                        If Not m_AddinDescList.ContainsKey(id) Then

                            s = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, sk, CStr(exp(i)), "QuaneVelVersion", ""))
                            If s <> "" Then
                                ver = 0
                                For k = 0 To 3
                                    Try
                                        ' Each of the four parts is taken from s in turn and
                                        ' packed like maxver. If any part throws, the version
                                        ' becomes -1 and fails the range check.
                                        ver = ver * 1000 + Val(clsStringUtil.NextString(s, "."))
                                    Catch ex As Exception
                                        ver = -1
                                        Exit For
                                    End Try
                                Next
                                ' Text left in s after four parts means the value had more than
                                ' four parts, and it is rejected with -1.
                                If s <> "" Then
                                    ver = -1
                                End If
                            Else
                                ' An entry without a QuaneVelVersion value is treated as the
                                ' newest accepted version, so it always passes the range check.
                                ver = maxver
                            End If

                            If (ver >= minver) And (ver <= maxver) Then
                                For k = 1 To m_temp_collectionDesc.Count
                                    entry = m_temp_collectionDesc.Item(k, Nothing)
                                    If entry.Id = id Then
                                        '2 Addins mit gleicher Id
                                        If ver > entry.VersionNumber Then
                                            'neuere Version gefunden
                                            m_temp_collectionDesc.Remove(k)
                                        Else
                                            ' An equal or older duplicate is discarded by making
                                            ' ver non-positive, which fails the ver > 0 test
                                            ' below.
                                            ver = -1
                                        End If
                                        Exit For
                                    End If
                                Next
                                If ver > 0 Then
                                    entry = New clsAddinDesc(id, sk, CStr(exp(i)), ver, True)
                                    m_temp_collectionDesc.Add(entry, Nothing, Nothing, Nothing)
                                End If
                            End If

                        End If
                    End If
                Next

                ' Ids in the temporary collection are unique, and none of them was in the
                ' dictionary, so these Add calls cannot collide.
                For k = 1 To m_temp_collectionDesc.Count
                    entry = m_temp_collectionDesc.Item(k, Nothing)
                    m_AddinDescList.Add(entry.Id, entry)
                Next

            End If
            Return m_AddinDescList
        End Function

        ''' <summary>
        ''' Returns Nothing when the object cannot be created, BeginInitialise returns Nothing, or
        ''' EndInitialise reports failure. Only a fully initialised add-in gets a wrapper.
        ''' </summary>
        Public Shared Function FactoryLoadAddin(ByVal addindesc As clsAddinDesc) As clsAddinWrapper
            Dim addin As JALREFEN.Interfaces.IQuaneVelAddinKernel
            Dim awrapper As clsAddinWrapper = Nothing
            Dim s As String, ret As IAsyncResult
            Dim msgState As Object

            addin = LoadObjectByReg(addindesc.RegBasePath, addindesc.RegSection, NameOf(JALREFEN.Interfaces.IQuaneVelAddinKernel))
            If Not addin Is Nothing Then
                ret = addin.BeginInitialise(modGlobalVariables.PWPO, Nothing, Nothing)
                If Not ret Is Nothing Then
                    If addin.EndInitialise(ret) Then
                        awrapper = New clsAddinWrapper(addin, addindesc)
                    End If
                    ' The language is sent even when EndInitialise returned False and no wrapper
                    ' is created.
                    addin.BeginSetLanguage(MainLanguage.SelectedLCID, Nothing, Nothing)

                Else
                    'The Addin Section could be customized, because this Addin is Deaktivated
                    'find user custom section first
                    msgState = clsRegistry.GetRegValue( _
                                          Microsoft.Win32.Registry.LocalMachine, _
                                          addindesc.RegBasePath, _
                                          "PWADDIN_SETTINGS", _
                                          addindesc.RegSection, _
                                          Nothing)
                    If msgState Is Nothing Then
                        msgState = clsRegistry.GetRegValue(
                                       Microsoft.Win32.Registry.LocalMachine,
                                       addindesc.RegBasePath,
                                       addindesc.RegSection,
                                       "State", -1)
                    End If
                    If msgState = 1 Then ' message verbose for this addin 1=on
                        s = CStr(clsRegistry.GetRegValue(
                                       Microsoft.Win32.Registry.LocalMachine,
                                       addindesc.RegBasePath,
                                       addindesc.RegSection,
                                       "", ""))
                        If s = "" Then s = "PWADDIN\" & addindesc.RegSection
                        ' The section's default value supplies the display name, falling back to
                        ' the registry path text.
                        modMessage.ShowMessage(MSG_ADDIN_DISABLE, QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, s)

                        ' Writing State 0 means the disabled notice appears only once; later loads
                        ' of this add-in stay silent.
                        clsRegistry.SetRegValue(
                                   Microsoft.Win32.Registry.LocalMachine,
                                   addindesc.RegBasePath,
                                   addindesc.RegSection,
                                   "State", 0)

                    End If
                End If
            End If
            Return awrapper

        End Function

        ''' <summary>
        ''' The shared constructor runs before any shared member is used, so the abandoned list is
        ''' filled before FactoryGetAddinDescriptions reads it.
        ''' </summary>
        Shared Sub New()
            ' Wegen REG_MULTI_SZ vergessen, Registry aufzuräumen
            m_AbandonedAddinIdList.Add("{7BE40D8A-F53B-4616-8D53-78134D422951}") 'Firmware-Addin

        End Sub
        ''' <summary>
        ''' The MenuChangedEvent subscription made here is removed again on unload or in Dispose.
        ''' </summary>
        Public Sub New(ByVal addin As JALREFEN.Interfaces.IQuaneVelAddinKernel, ByVal addindesc As clsAddinDesc)
            m_Addin = addin
            m_AddinDesc = addindesc
            AddHandler addin.MenuChangedEvent, AddressOf Addin_MenuChanged
        End Sub

        ''' <summary>
        ''' If removing the handler throws, ok stays False, the references are kept and False is
        ''' returned. On the non-disposing path only the references are cleared.
        ''' </summary>
        Protected Overrides Function Dispose(disposing As Boolean) As Boolean
            Dim ok As Boolean = False

            If disposing Then
                Try
                    If Not m_Addin Is Nothing Then
                        RemoveHandler Addin.MenuChangedEvent, AddressOf Addin_MenuChanged
                    End If
                    ok = True
                Catch ex As Exception
                    PWDebug.ShowException(ex)
                End Try
            Else
                ok = True
            End If
            If ok Then
                m_Addin = Nothing
                m_AddinDesc = Nothing
            End If
            Return ok
        End Function

        ''' <summary>
        ''' Toolbar types are looked up per add-in id through MainForm.GetToolBar, and all other
        ''' types come from MainForm's indexer. The result may be a ToolStripMenuItem, a ToolStrip
        ''' or Nothing, and callers test which.
        ''' </summary>
        Private Function GetMainMenu(typ As Enumerations.QuaneVelEnumMenuTyp) As Object
            Select Case typ
                Case QuaneVelEnumMenuTyp.ID_TOOLBAR_PROJECT,
                    QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC,
                    QuaneVelEnumMenuTyp.ID_TOOLBAR_DEVICE,
                    QuaneVelEnumMenuTyp.ID_TOOLBAR_DEVICE
                    Return MainForm.GetToolBar(m_AddinDesc.Id, typ, "")
                Case Else
                    Return MainForm(typ)
            End Select
        End Function

        ''' <summary>
        ''' Removes every item tagged as belonging to this add-in and returns the index of the first
        ''' one removed, or -1 if none were found or the menu type is not recognised. For example,
        ''' with items [A, X1, X2, B] where X1 and X2 are this add-in's, it returns 1 and leaves [A,
        ''' B], so UpdateMenu can re-insert at the same place.
        ''' </summary>
        Private Function RemoveMenu(typ As QuaneVelEnumMenuTyp) As Integer
            Dim c As Integer = -1
            Dim menu As Object
            menu = GetMainMenu(typ)
            If TypeOf menu Is ToolStripMenuItem Then

                Dim toolBar As ToolStripMenuItem = CType(menu, ToolStripMenuItem)
                ' Items are gathered first and removed afterwards, because removing while indexing
                ' forwards would shift the later items and skip some of them.
                Dim l_remove As New List(Of ToolStripItem)

                For i As Integer = 0 To toolBar.DropDownItems.Count - 1
                    Dim sm As ToolStripItem = toolBar.DropDownItems(i)
                    Dim smi As clsAddinMenu = TryCast(sm.Tag, clsAddinMenu)
                    If Not smi Is Nothing Then
                        If smi.AddinId = m_AddinDesc.Id Then
                            If c < 0 Then
                                c = i
                            End If
                            l_remove.Add(sm)
                        End If
                    End If
                Next
                For Each sm As ToolStripItem In l_remove
                    toolBar.DropDownItems.Remove(sm)
                Next

            ElseIf TypeOf menu Is ToolStrip Then
                Dim toolBar As ToolStrip = CType(menu, ToolStrip)
                Dim tbtn As ToolStripItem
                Dim l_remove As New List(Of ToolStripItem)

                For i As Integer = 0 To toolBar.Items.Count - 1
                    tbtn = toolBar.Items(i)
                    Dim smi As clsAddinMenu = TryCast(tbtn.Tag, clsAddinMenu)
                    If Not smi Is Nothing Then
                        If smi.AddinId = m_AddinDesc.Id Then
                            If c < 0 Then
                                c = i
                            End If
                            l_remove.Add(tbtn)
                        End If
                    End If
                Next
                For Each tlb As ToolStripItem In l_remove
                    toolBar.Items.Remove(tlb)
                Next
            End If
            Return c

        End Function

        ''' <summary>
        ''' The steps run in order, and each runs only if the one before succeeded: close windows of
        ''' the add-in's UI type, close windows whose Source is this add-in, ask the add-in to
        ''' unload, then strip menus and event links. With forceunload the wrapper leaves ADDINCol
        ''' even when a step fails, and no message is shown.
        ''' </summary>
        Friend Function UnloadAddin(Optional ByVal forceunload As Boolean = False) As Boolean
            Dim ret As Boolean = False

            If Not m_UnloadActive Then
                m_UnloadActive = True

                Try
                    ' A local copy is taken, because m_Addin is set to Nothing further down while
                    ' this reference is still needed for the Source comparison.
                    Dim loadedAddin = m_Addin
                    If Not loadedAddin Is Nothing Then
                        Dim win As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection
                        ret = True
                        'try close every not closed Window of this Plugin first
                        Select Case m_Addin.AddinTyp
                            Case QuaneVelEnumAddinTyp.ID_ADDIN_PROJECT  '1
                                For Each w As JALREFEN.Interfaces.IQuaneVelWindow In win
                                    If w.UiTypInfo = "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}" Then
                                        If Not AsyncActionHelper.UnloadWindow(w) Then
                                            ret = False
                                        End If
                                    End If
                                Next
                            Case QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE '2
                                For Each w As JALREFEN.Interfaces.IQuaneVelWindow In win
                                    If w.UiTypInfo = "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}" Then
                                        If Not AsyncActionHelper.UnloadWindow(w) Then
                                            ret = False
                                        End If
                                    End If
                                Next
                        End Select
                        If ret Then
                            ' if Addin only starts own Windows, close all own Windows
                            Dim l_remove As New List(Of JALREFEN.Interfaces.IQuaneVelWindow)
                            Dim addin As JALREFEN.Interfaces.IQuaneVelAddinKernel
                            addin = loadedAddin
                            ' Matching windows are collected first and closed in a second loop, so
                            ' the enumeration of win is finished before any window is unloaded. In
                            ' that second loop the first failure stops it.
                            For Each w As JALREFEN.Interfaces.IQuaneVelWindow In win
                                If w.Source Is addin Then
                                    l_remove.Add(w)
                                End If
                            Next

                            For Each w As JALREFEN.Interfaces.IQuaneVelWindow In l_remove
                                If Not AsyncActionHelper.UnloadWindow(w) Then
                                    ret = False
                                    Exit For
                                End If
                            Next
                            l_remove = Nothing
                        End If
                        If ret Then
                            Dim res As IAsyncResult
                            ' A Nothing result from BeginUnload counts as failure, so the add-in
                            ' stays loaded.
                            res = m_Addin.BeginUnload(Nothing, Nothing)
                            If Not res Is Nothing Then
                                ret = m_Addin.EndUnload(res)
                            Else
                                ret = False
                            End If
                        End If
                        If ret Then
                            ' All of the add-in's menu and toolbar entries are removed before the
                            ' event handler is detached and m_Addin is cleared. Both of those
                            ' later steps still need m_Addin.
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_MENU_PROJECT)                 'Menu
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_MENU_PROJECT)            'Menu
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_MENU_DEVICE)           'Menu
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_MENU_EXTRAS)                 'Menu
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_MENU_VIEW)                  'Menu
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_TOOLBAR_DEVICE)              'ToolBar
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_TOOLBAR_DEVICE)           'ToolBar
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_TOOLBAR_PROJECT)          'ToolBar
                            RemoveMenu(QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC)      'ToolBar
                            MainForm.ResetDeviceMenu()
                            RemoveHandler m_Addin.MenuChangedEvent, AddressOf Addin_MenuChanged

                            ' m_Addin.Id is still needed here, so m_Addin is cleared only after
                            ' this call.
                            MainForm.RemoveToolStrip(m_Addin.Id, QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC, "")
                            m_Addin = Nothing
                            ret = True
                        Else
                            If Not forceunload Then
                                'check For opened Windows
                                modMessage.ShowMessage(MSG_UNLOAD_ADDIN_NOT_POSSIBLE, QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                            End If
                        End If
                        ' A successful unload always removes the wrapper from ADDINCol. A failed
                        ' unload removes it only when forced.
                        If ret Or forceunload Then
                            ADDINCol.Remove(Me)
                        End If

                    Else
                        ' An already unloaded wrapper counts as success and is not removed from
                        ' ADDINCol again.
                        ret = True
                    End If
                Catch ex As Exception
                    PWDebug.ShowData(1, "Unload Addin failed: " & ex.Message)
                    ret = False

                Finally
                    ' The guard is reset in Finally, so an exception cannot leave the wrapper
                    ' permanently unable to unload.
                    m_UnloadActive = False
                End Try
            End If
            Return ret
        End Function

        ''' <summary>
        ''' The add-in's old items are removed first, and their former position i becomes the
        ''' insertion point, so rebuilt items appear where the old ones were. If the add-in returns
        ''' no commands, the old items are removed and nothing replaces them.
        ''' </summary>
        Friend Sub UpdateMenu(typ As Enumerations.QuaneVelEnumMenuTyp, node As JALREFEN.Interfaces.IQuaneVelProjectNode)
            If Not m_Addin Is Nothing And Not m_UnloadActive Then
                Dim i As Integer
                i = RemoveMenu(typ)

                Dim cmds As ReadOnlyCollection(Of QuaneVelMenuItem)
                cmds = modUseCase.GetAddinMenu(m_Addin, typ, node)

                If Not cmds Is Nothing AndAlso cmds.Count > 0 Then
                    Dim menu As Object

                    menu = GetMainMenu(typ)
                    If menu Is Nothing Then
                        If typ = QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC Then
                            ' Only the add-in specific toolbar is created on demand. Other missing
                            ' menus mean the user has not enabled them, and nothing is added.
                            menu = MainForm.AddSafeToolBar(m_Addin.Id, typ, "")
                        End If
                    End If
                    ' continue only if user enabled a toolstrip
                    If Not menu Is Nothing Then
                        If TypeOf menu Is ToolStripMenuItem Then
                            Dim toolBar As ToolStripMenuItem = CType(menu, ToolStripMenuItem)
                            Dim l_sub As New List(Of ToolStripItem)

                            ' The first pass creates one item per command, in cmds order, so
                            ' l_sub(n) always belongs to cmds(n). The second pass relies on this
                            ' index match to attach items to their parents.
                            For Each c As QuaneVelMenuItem In cmds
                                Dim smi As ToolStripItem
                                ' A caption of "-" becomes a separator, which gets no click
                                ' handler.
                                If c.Caption = "-" Then
                                    smi = New ToolStripSeparator
                                Else
                                    smi = New ToolStripMenuItem(c.Caption)
                                    CType(smi, ToolStripMenuItem).Checked = c.Checked
                                    AddHandler smi.Click, AddressOf Me.Menu_Click
                                End If

                                With smi
                                    .Enabled = c.Enabled
                                    If Not IsNothing(c.Icon) Then
                                        .Image = MainForm.FormatImage(c.Icon.ToBitmap)
                                    End If
                                    .Tag = New clsAddinMenu(m_AddinDesc.Id, c)
                                End With
                                l_sub.Add(smi)
                            Next

                            ' Top-level items are inserted at i, with i advanced after each, to
                            ' keep their order. For example, with i = 3, commands [File, Open with
                            ' Parent File] put File at 3, and Open goes into File's drop-down. A
                            ' command whose Parent is not found among cmds stays top-level.
                            For n As Integer = 0 To cmds.Count - 1
                                Dim c As QuaneVelMenuItem = cmds(n)
                                Dim parent As ToolStripMenuItem = toolBar
                                Dim smi As ToolStripItem = l_sub(n)

                                If Not c.Parent Is Nothing Then
                                    Dim j As Integer
                                    For j = 0 To cmds.Count - 1
                                        ' Parents are matched by reference, not by caption.
                                        If c.Parent Is cmds(j) Then
                                            'parent sollte jetzt l_sub(j) sein
                                            parent = CType(l_sub(j), ToolStripMenuItem)
                                            Exit For
                                        End If
                                    Next
                                End If
                                If parent Is toolBar Then
                                    If i < 0 Then
                                        parent.DropDownItems.Add(smi)
                                    Else
                                        parent.DropDownItems.Insert(i, smi)
                                        i += 1
                                    End If
                                Else
                                    parent.DropDownItems.Add(smi)
                                End If
                                ' An item that has children loses its Menu_Click handler, so
                                ' clicking it only opens its drop-down and does not run a command.
                                ' For the top-level menu this removes a handler that was never
                                ' added.
                                RemoveHandler parent.Click, AddressOf Menu_Click
                            Next

                        ElseIf TypeOf menu Is ToolStrip Then
                            'several Items in a Toolbar are working as Toggle-Buttons
                            'such as Tablist in DeviceContext
                            Dim toolBar As ToolStrip = CType(menu, ToolStrip)
                            Dim tbtn As ToolStripButton
                            Dim l_sub As New List(Of ToolStripItem)

                            ' Separate by Dropdown Button
                            If typ <> QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC Then
                                Dim tsep As ToolStripSeparator
                                tsep = New ToolStripSeparator
                                tsep.Tag = New clsAddinMenu(m_AddinDesc.Id, Nothing)
                                If i < 0 Then
                                    toolBar.Items.Add(tsep)
                                Else
                                    toolBar.Items.Insert(i, tsep)
                                    i += 1
                                End If
                            End If

                            ' Each command becomes one button in cmds order, with its caption
                            ' shown only as a tooltip. Parent links are not used in this branch.
                            For Each c As QuaneVelMenuItem In cmds
                                tbtn = New ToolStripButton
                                AddHandler tbtn.Click, AddressOf Menu_Click
                                With tbtn
                                    .ToolTipText = c.Caption
                                    .Enabled = c.Enabled
                                    .Checked = c.Checked  'anstelle DownClick implementieren
                                    If Not IsNothing(c.Icon) Then
                                        .Image = MainForm.FormatImage(c.Icon.ToBitmap)
                                    End If
                                    .Tag = New clsAddinMenu(m_AddinDesc.Id, c)
                                End With
                                If i < 0 Then
                                    toolBar.Items.Add(tbtn)
                                Else
                                    toolBar.Items.Insert(i, tbtn)
                                    i += 1
                                End If
                            Next


                        End If

                    End If
                End If

            End If
        End Sub

        Friend ReadOnly Property Addin As JALREFEN.Interfaces.IQuaneVelAddinKernel
            Get
                Return m_Addin
            End Get
        End Property
        Friend ReadOnly Property AddinDesc As clsAddinDesc
            Get
                Return m_AddinDesc
            End Get
        End Property

        ''' <summary>
        ''' The event may arrive on any thread. Off the GUI thread, the handler re-posts itself
        ''' through BeginInvoke and returns at once, and the later call on the GUI thread does the
        ''' update. When MainForm is Nothing the event is ignored.
        ''' </summary>
        Private Sub Addin_MenuChanged(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventMenuChangedArgs)
            Try
                PWDebug.TraceIn()
                If MainForm IsNot Nothing Then
                    If PWPO.GUIThreadInvoker.InvokeRequired Then
                        PWPO.GUIThreadInvoker.BeginInvoke(New EventHandler(Of JALREFEN.EventArgs.QuaneVelEventMenuChangedArgs)(AddressOf Addin_MenuChanged), New Object() {sender, e})
                    Else
                        UpdateMenu(e.MenuTyp, e.ProjectNode)
                    End If
                End If
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' The tag on the clicked item identifies the command. When GetUserInterfaceProgId returns
        ''' a non-empty id, a window is shown: modally for the standard and fixed-border display
        ''' types, otherwise non-modally with a fresh GUID. When it returns an empty id, the add-in
        ''' is asked to start the application itself.
        ''' </summary>
        Public Sub Menu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                PWDebug.TraceIn()
                Dim smi As ToolStripItem = TryCast(sender, ToolStripItem)
                Dim cmd As clsAddinMenu
                Dim um As JALREFEN.Enumerations.QuaneVelEnumWindowDisplayTyp
                Dim isContext As Boolean = False

                If Not smi Is Nothing Then
                    cmd = TryCast(smi.Tag, clsAddinMenu)
                    If Not cmd Is Nothing Then
                        ' Separators created for toolbars carry a Nothing menu item, so clicks on
                        ' them do nothing.
                        If Not cmd.MenuItem Is Nothing Then
                            If GetUserInterfaceProgId(m_Addin, cmd.MenuItem.UiTyp, cmd.MenuItem.UiTypInfo, um, isContext) <> "" Then

                                Select Case um
                                    Case QuaneVelEnumWindowDisplayTyp.ID_STANDARD, QuaneVelEnumWindowDisplayTyp.ID_MODAL_FIXEDBORDER
                                        AsyncActionHelper.ShowModalWindow(PWPOUiKernel, m_Addin, cmd.MenuItem.UiTyp, cmd.MenuItem.UiTypInfo, Nothing)
                                    Case Else
                                        PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), m_Addin, cmd.MenuItem.UiTyp, cmd.MenuItem.UiTypInfo, Nothing, Nothing)
                                End Select
                            Else
                                m_Addin.BeginStartApplication(cmd.MenuItem.UiTyp, cmd.MenuItem.UiTypInfo, Nothing, Nothing)

                            End If

                        End If
                    End If

                End If
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

#Region "Member"

        Private m_Addin As JALREFEN.Interfaces.IQuaneVelAddinKernel
        Private m_AddinDesc As clsAddinDesc = Nothing
#End Region

    End Class

    ''' <summary>
    ''' Tag object placed on every menu item, button and separator this wrapper creates. AddinId
    ''' lets RemoveMenu find the add-in's items. MenuItem is Nothing for toolbar separators.
    ''' </summary>
    Public Class clsAddinMenu
        Inherits clsBase
        Public Sub New(ByVal addinid As String, ByVal menuiten As JALREFEN.Classes.QuaneVelMenuItem)
            MyBase.New(False)
            m_AddinId = addinid
            m_MenuItem = menuiten
        End Sub

        Protected Overrides Function Dispose(disposing As Boolean) As Boolean
            Return MyBase.Dispose(disposing)
        End Function

        Friend ReadOnly Property MenuItem As JALREFEN.Classes.QuaneVelMenuItem
            Get
                Return m_MenuItem
            End Get
        End Property
        Friend ReadOnly Property AddinId As String
            Get
                Return m_AddinId
            End Get
        End Property
        Private m_AddinId As String
        Private m_MenuItem As JALREFEN.Classes.QuaneVelMenuItem

    End Class


End Namespace
