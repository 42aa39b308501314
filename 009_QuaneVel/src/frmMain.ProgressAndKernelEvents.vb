' Bridges background work and kernel events to the main window's controls. CreateProgress
' registers a progress id in m_ProgressCol and may queue creation of a progress control, whose
' result GetProgress later collects. SetProgress averages every registered value into one overall
' figure, and RemoveProgress resets that figure and removes the control. The error, window,
' project and selection handlers first check that the form is not being disposed, then post their
' matching DoOn routine with BeginInvoke, so control changes run on the UI thread. Update re-reads
' every localized caption and rebuilds the menus and toolbars that depend on them.
Imports System.Windows.Forms
Imports QuaneVel.Print
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports System.Threading
Imports System.Text
Imports System.ComponentModel
Imports System.Collections.Generic
Imports JALREFEN.Enumerations
Imports System.Drawing
Imports PWUtil5
Imports PWUtil5.frmBaseForm
Imports DotNetMagic.Forms
Imports DotNetMagic.Controls
Imports DotNetMagic.Common

Namespace QuaneVel

Partial Friend Class frmMain
   Inherits frmBaseForm
   Implements IQuaneVelDescriptor
   Implements IQuaneVelWindow
   Implements IPWLanguage

#Region "Declarations"

    ''' <summary>
    ''' Returns the first child frmPWStdForm in PWPO.WindowCollection whose host has the focus; the
    ''' focus test depends on the window style. Windows that are not frmPWStdForm or not child
    ''' windows are skipped. Returns Nothing when no window matches or when an exception occurs; the
    ''' exception is shown through PWDebug.
    ''' </summary>
    Friend Function GetActiveWindow() As IQuaneVelWindow
      Try
         PWDebug.TraceIn()
         For Each Wnd As IQuaneVelWindow In PWPO.WindowCollection
            If TypeOf Wnd Is frmPWStdForm Then
               Dim frmNew As frmPWStdForm = CType(Wnd, frmPWStdForm)
               If frmNew.ChildWindow Then
                  If frmNew.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsClassicMDI Then
                     If CType(frmNew.MDIChild, Control).ContainsFocus Then
                        Return frmNew
                     End If
                  ElseIf frmNew.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsTabbedMDI Then
                     ' Tabbed MDI: the tab group must have focus and this window's tab page must
                     ' be the active one, because the group holds the focus for every tab it
                     ' shows.
                     If tabgrpMain.ContainsFocus And frmNew.TabPage Is tabgrpMain.ActiveTabPage Then
                        Return frmNew
                     End If
                  ElseIf frmNew.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsDocking Then
                     ' Docked content may have no parent window content; without this check the
                     ' next line would throw.
                     If Not IsNothing(frmNew.Content.ParentWindowContent) Then
                        If frmNew.Content.ParentWindowContent.ContainsFocus And frmNew.Content Is frmNew.Content.ParentWindowContent.CurrentContent Then
                           Return frmNew
                        End If
                     End If
                  End If
               End If
            End If
         Next
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' Collects the ctrlProgress built by the delegate that CreateProgress queued. Returns Nothing
   ''' for a null result (the progress window option was off) or for a call that has not finished
   ''' yet, so callers can poll again later.
   ''' </summary>
   Friend Function GetProgress(ByVal asyncresult As IAsyncResult) As ctrlProgress
      Dim ret As ctrlProgress = Nothing

      If Not (asyncresult Is Nothing) Then
         If (asyncresult.IsCompleted) Then
            ret = Me.EndInvoke(asyncresult)
         End If
      End If

      Return ret
   End Function

   ''' <summary>
   ''' The id is registered with 0 even when no window is shown, so it still counts in the average
   ''' that SetProgress computes. The returned IAsyncResult is the handle that GetProgress needs; it
   ''' is Nothing when the option is off.
   ''' </summary>
   Friend Function CreateProgress(ByVal id As String, ByVal title As String) As IAsyncResult
      Dim ret As IAsyncResult = Nothing

      m_ProgressCol.Add(0.0F, id)
      'Anzeige nur anzeigen wen die option aktiviert ist
      If ProgramParameterShowProgressWindow.Value Then
         ' Posts the creation of the progress control to the UI thread, passing the id and title
         ' as the delegate arguments.
         ret = Me.BeginInvoke(m_CreateProgressDelegate, {id, title})
      End If
      Return ret
   End Function

   ''' <summary>
   ''' Resets the overall progress on PWPO to 0. The control is then removed directly when already
   ''' on the UI thread, otherwise the removal is posted to it.
   ''' </summary>
   Friend Sub RemoveProgress(ByVal id As String, ByVal ctrl As ctrlProgress)
      PWPO.SetProgress(0)

      If Me.InvokeRequired Then
         Me.BeginInvoke(m_RemoveProgressDelegate, {id, ctrl})
      Else
         IntRemoveProgress(id, ctrl)
      End If

   End Sub

   ''' <summary>
   ''' The overall progress is the mean of all registered entries. Example: ids A at 0.5 and B at
   ''' 1.0 give (0.5 + 1.0) / 2 = 0.75. The lock keeps concurrent callers from reading the list
   ''' while another caller is replacing an entry.
   ''' </summary>
   Friend Sub SetProgress(ByVal id As String, ByVal progress As Single)
      Dim Value As Single

      SyncLock m_ProgressCol
         'First Remove the old value from the list, then set the new value
         m_ProgressCol.Remove(id)
         m_ProgressCol.Add(progress, id)

         Value = 0.0F
         ' Items are indexed from 1. Count is at least 1 here because of the Add just above, so
         ' the division cannot be by zero.
         For i As Integer = 1 To m_ProgressCol.Count()
            Value += CSng(m_ProgressCol.Item(i))
         Next
         Value /= m_ProgressCol.Count
      End SyncLock
      ' The overall value is published outside the lock, and the UI update is posted when this
      ' runs off the UI thread.
      PWPO.SetProgress(Value)

      If Me.InvokeRequired Then
         Me.BeginInvoke(m_UpdateProgressDelegate, {Value})
      Else
         IntUpdateProgress(Value)
      End If

   End Sub

#End Region

    ''' <summary>
    ''' Default property, so frmMain(typ) gives the top-level menu item for a menu type. A type not
    ''' listed below yields Nothing.
    ''' </summary>
    Default Public ReadOnly Property MainMenu(ByVal typ As JALREFEN.Enumerations.QuaneVelEnumMenuTyp) As ToolStripMenuItem
      Get
         Dim ret As ToolStripMenuItem = Nothing

         Select Case typ
            Case QuaneVelEnumMenuTyp.ID_MENU_FILE
               ret = mnFile
            Case QuaneVelEnumMenuTyp.ID_MENU_PROJECT
               ret = mnProject
            Case QuaneVelEnumMenuTyp.ID_MENU_EXTRAS
               ret = mnExtras
            Case QuaneVelEnumMenuTyp.ID_MENU_VIEW
               ret = mnView
            Case QuaneVelEnumMenuTyp.ID_MENU_HELP
               ret = mnHelp
            Case QuaneVelEnumMenuTyp.ID_MENU_DEVICE
               ret = mnDevice
         End Select
         Return ret
      End Get
   End Property

#Region "Overrides of the ContextMenu"
   ''' <summary>
   ''' Builds a new context menu for the device node and shows it. The result, when one is given, is
   ''' completed after ShowContextMenu returns: with the caught exception on failure, otherwise with
   ''' True. Exceptions are both shown through PWDebug and passed to the result.
   ''' </summary>
   Public Overloads Sub ShowDevicePopup(ByVal result As AsyncResult(Of  Boolean), ByVal node As IQuaneVelProjectNode)
      Dim LocalError As Exception = Nothing

      Try
         PWDebug.TraceIn()
         Dim Popup As New ContextMenuStrip

         SetDeviceMenu(Popup.Items, node, False)

         ShowContextMenu(Popup)

         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
         LocalError = ex
      End Try

      If Not (result Is Nothing) Then
         If Not (LocalError Is Nothing) Then
            result.SetAsCompleted(LocalError, False)
         Else
            result.SetAsCompleted(True, False)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Same flow as ShowDevicePopup, but the menu items come from SetPlantNodeMenu for a plant node.
   ''' </summary>
   Friend Sub ShowPlantPopup(ByVal result As AsyncResult(Of  Boolean), ByVal node As IQuaneVelPlantNode)
      Dim LocalError As Exception = Nothing

      Try
         PWDebug.TraceIn()
         Dim Popup As New ContextMenuStrip

         SetPlantNodeMenu(Popup.Items, node)
         ShowContextMenu(Popup)

         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
         LocalError = ex
      End Try

      If Not (result Is Nothing) Then
         If Not (LocalError Is Nothing) Then
            result.SetAsCompleted(LocalError, False)
         Else
            result.SetAsCompleted(True, False)
         End If
      End If
   End Sub

#End Region

   ''' <summary>
   ''' Returns the descriptor Id, so the language id is the same fixed GUID that DescriptorId
   ''' returns.
   ''' </summary>
   Public ReadOnly Property ID() As String Implements IPWLanguage.ID
      Get
         Return CType(Me, IQuaneVelDescriptor).Id
      End Get
   End Property

#Region "language export import part"

#Region "Declarations"

   'show in status bar

   'show in error popup menu

#End Region

   ''' <summary>
   ''' Does nothing while the form is disposing. Refreshes m_Language, then fetches each caption by
   ''' key, using the German text as the default. Fixed strings and tab-group menu texts come first,
   ''' then the registered menus, toolbar items and tool strips. The dependent menus and toolbars
   ''' are rebuilt last, so they pick up the new strings.
   ''' </summary>
   Public Sub Update() Implements IPWLanguage.Update
      If Not Me.Disposing Then
         Dim TBS As TOOLBAR_DESC

         m_Language.Update()

			m_ErrorStr = m_Language.GetString("Error", "Gerätefehler")
			'Monitor menu
			m_ErrorMonitorStr = m_Language.GetString("ErrorMonitor", "&Fehler Monitor")
			m_NonameFileStr = m_Language.GetString("NonameFile", "<NONAME>")

			m_MenuConnectStr = m_Language.GetString("MenuConnect", "&Verbindung aufbauen")
			m_MenuDisconnectStr = m_Language.GetString("MenuDisconnect", "Verbindung &trennen")
			m_MenuWriteDeviceStr = m_Language.GetString("MenuWriteDevice", "Daten in Gerät schrei&ben")
			m_MenuReadDeviceStr = m_Language.GetString("MenuReadDevice", "Daten aus Gerät &lesen")
			m_MenuAdditionalFuncStr = m_Language.GetString("MenuAdditionalFunc", "&Weitere Funktionen")
			m_MenuPrintStr = m_Language.GetString("MenuPrint", "Druc&ken")
			m_MenuAddStr = m_Language.GetString("MenuAdd", "&Gerät hinzufügen")
			m_MenuExchangeStr = m_Language.GetString("MenuExchange", "Gerät aus&tauschen")
			m_MenuDeleteStr = m_Language.GetString("MenuDelete", "Gerä&t entfernen")
			m_MenuPropertiesStr = m_Language.GetString("MenuProperties", "&Eigenschaften")
			m_MenuWritefileStr = m_Language.GetString("MenuWritefile", "Gerätedaten in Datei &schreiben")
			m_MenuGetDeviceStateStr = m_Language.GetString("MenuGetDeviceState", "Gerätestatus lesen")
			m_MenuDeviceStr = m_Language.GetString("MenuPlantDevice", "&Gerät")

         m_MenuPlantConnectStr = m_Language.GetString("MenuPlantConnect", "&Verbindung zu den Gerät(en) des Knotens aufbauen")
         m_MenuPlantDisconnectStr = m_Language.GetString("MenuPlantDisconnect", "Verbindung zu den Gerät(en) des Knotens &trennen")
			m_MenuPlantWriteDeviceStr = m_Language.GetString("MenuPlantWriteDevice", "Daten in Gerät(e) des Knotens schrei&ben")
			m_MenuPlantReadDeviceStr = m_Language.GetString("MenuPlantReadDevice", "Daten aus Gerät(en) des Knotens &lesen")
			m_MenuPlantAddIconStr = m_Language.GetString("MenuPlantIconAdd", "&Icon hinzufügen")
			m_MenuPlantDeleteIconStr = m_Language.GetString("MenuPlantIconDelete", "Icon ent&fernen")
			m_MenuPlantAddStr = m_Language.GetString("MenuPlantAdd", "&Knoten hinzufügen")
			m_MenuPlantDeleteStr = m_Language.GetString("MenuPlantDelete", "Kno&ten entfernen")
			m_MenuPlantReadDeviceStatesStr = m_Language.GetString("MenuPlantReadDeviceStates", "Gerätestatus aus Geräten des gewählten Knoten lesen")


			Me.tabgrpMain.CloseMenuText = m_Language.GetString("TabbedMDICloseMenu", "S&chliessen")
			Me.tabgrpMain.ProminentMenuText = m_Language.GetString("TabbedMDIProminentMenu", "&Hervorstehend")
			Me.tabgrpMain.RebalanceMenuText = m_Language.GetString("TabbedMDIRebalanceMenu", "&Ausgleichen")
			Me.tabgrpMain.MovePreviousMenuText = m_Language.GetString("TabbedMDIMovePrevMenu", "&Vorigen veschieben")
			Me.tabgrpMain.MoveNextMenuText = m_Language.GetString("TabbedMDIMoveNextMenu", "&Nächsten veschieben")
			Me.tabgrpMain.NewVerticalMenuText = m_Language.GetString("TabbedMDINewVertMenu", "Neu &senkrecht")
			Me.tabgrpMain.NewHorizontalMenuText = m_Language.GetString("TabbedMDINewHorizMenu", "Neu &waagerecht")

			m_DiagnosisScanActiveStr = m_Language.GetString("DiagnosisScanActive", "Scan läuft gerade")

         ' m_MenuCol is indexed from 1; each MENU_DESC supplies the language key, the default text
         ' and the menu item to relabel.
         For menuIndex As Int64 = 1 To m_MenuCol.Count
            Dim MD As MENU_DESC = CType(m_MenuCol.Item(menuIndex), MENU_DESC)
            MD.menu.Text = m_Language.GetString(MD.name, MD.defvalue)
         Next

         ' The dictionary is locked while it is iterated. The button text is taken from the
         ' translated string through clsStringUtil.NextString with a "|" separator, and the
         ' tooltip is set from stmp after that call.
         SyncLock m_ToolbarItemList
            For Each TD As KeyValuePair(Of String, TOOLBAR_DESC) In m_ToolbarItemList
               TBS = TD.Value
               Dim stmp As String = m_Language.GetString(TBS.Name, TBS.DefText)
               TBS.Menu.Text = clsStringUtil.NextString(stmp, "|")
               TBS.Menu.ToolTipText = stmp
            Next
         End SyncLock

         SyncLock m_ToolBarList
            For Each TB As KeyValuePair(Of String, clsToolstripDescription) In m_ToolBarList
               Dim TD As clsToolstripDescription = TB.Value
               ' Tool strips with an empty default text keep their current text and are not
               ' translated.
               If TD.DefText <> "" Then
                  TD.Strip.Text = m_Language.GetString(TD.Name, TD.DefText)
               End If
            Next
         End SyncLock

			' These rebuilds run after all strings are refreshed, so rebuilt items use the new
			' captions. The device menu is rebuilt for the node currently selected in the project.
			UpdateProjectToolbar()

         UpdateAddinMenus()

         NewDeviceMenu(SOLRIREL.SelectedProjectNode)

         stiUserRole.Text = SOLRIREL.UserName

         SetErrorTooltip()

         SetFilename()
      End If
   End Sub

#End Region

#Region "IPWErrorHandler Implementation"

   'Fehler bestätigen (Button Click) 
   Private Sub DoOnAcknowledge()
      ' Runs on the UI thread, posted by ErrorHandler_Acknowledge. Stops timError and sets the
      ' status icon to open if errors remain in the collection, otherwise to acknowledged.
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            timError.Enabled = False

            If SOLRIRELError.Collection.Count > 0 Then
               stiError.Image = imgStatusbar.Images.Item(QuaneVelFehlerStatus.Offen)
            Else
               stiError.Image = imgStatusbar.Images.Item(QuaneVelFehlerStatus.Quittiert)
            End If

            SetErrorTooltip()
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   'Fehler neu aufgetreten
   Private Sub DoOnAdd()
      ' Runs on the UI thread, posted by ErrorHandler_Add. Starts timError and refreshes the
      ' tooltip; the status icon is not changed here.
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            timError.Enabled = True
            SetErrorTooltip()
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   'Die Fehlerliste wurde gelöscht
   Private Sub DoOnClear()
      ' Runs on the UI thread, posted by ErrorHandler_Clear. The list is empty, so the icon is set
      ' to acknowledged without checking the collection.
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            timError.Enabled = False
            stiError.Image = imgStatusbar.Images.Item(QuaneVelFehlerStatus.Quittiert)
            SetErrorTooltip()
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' These error handlers may be raised from any thread, so they only post the work. The disposal
   ''' check avoids BeginInvoke on a form that is being torn down, where it would throw.
   ''' </summary>
   Public Sub ErrorHandler_Acknowledge(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            'der Fehler muss nicht mehr behandelt werden
            Me.BeginInvoke(New DoOnAcknowledgeDelegate(AddressOf DoOnAcknowledge))
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Posts DoOnAdd for a newly reported error; the error details in e are not used.
   ''' </summary>
   Public Sub ErrorHandler_Add(ByVal sender As Object, ByVal e As QuaneVelEventActionErrorDescriptorArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            Me.BeginInvoke(New DoOnAddDelegate(AddressOf DoOnAdd))
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Posts DoOnClear after the error list was cleared.
   ''' </summary>
   Public Sub ErrorHandler_Clear(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            Me.BeginInvoke(New DoOnClearDelegate(AddressOf DoOnClear))
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

#End Region

#Region "IQuaneVelDescriptor"

   ''' <summary>
   ''' Fixed GUID that identifies this window; it is also returned by the ID property.
   ''' </summary>
   Private ReadOnly Property DescriptorId() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
      Get
         Return "{D68A3662-A219-4166-856C-E582C163819E}"
      End Get
   End Property

	Private ReadOnly Property ObjectTyp() As QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
		Get
			Return QuaneVelEnumObjectTyp.ID_PWWINDOW
		End Get
	End Property

   Private ReadOnly Property Version() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
      Get
         Return "6.1.0.15"
      End Get
   End Property

#End Region


#Region "UI"

   'Add windows
   Private Delegate Sub DoOnAddWindowDelegate(ByVal pwwnd As IQuaneVelWindow)
   ''' <summary>
   ''' Only PWPO windows are handled. Their UiTypInfo selects one of two type ids, which checks the
   ''' project or catalogue menu item and toolbar button and stores the window's descriptor id in
   ''' m_WndProject or m_WndDeviceCatalogue. Any other window is ignored.
   ''' </summary>
   Private Sub DoOnAddWindow(ByVal pwwnd As IQuaneVelWindow)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            'to set the check marks to the window menu items
            If (pwwnd.UiTyp = QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW) Then
               Select Case pwwnd.UiTypInfo
                  Case "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
                     mnProjectWindow.Checked = True
                     ToolbarItemProject.Checked = True
                     m_WndProject = CType(pwwnd, IQuaneVelDescriptor).Id
                  Case "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
                     mnCatalogue.Checked = True
                     ToolbarItemDeviceCatalogue.Checked = True
                     m_WndDeviceCatalogue = CType(pwwnd, IQuaneVelDescriptor).Id
               End Select
            End If
         End If
         PWDebug.TraceOut()

      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   Private m_OpenWindowList As List(Of String)


   'remove the windows
   Private Delegate Sub DoOnRemoveWindowDelegate(ByVal pwwnd As IQuaneVelWindow)
   ''' <summary>
   ''' Reverses DoOnAddWindow's check marks for the same two type ids when such a window closes.
   ''' </summary>
   Private Sub DoOnRemoveWindow(ByVal pwwnd As IQuaneVelWindow)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then

            'to set the check marks to the window menu items
            If (pwwnd.UiTyp = QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW) Then
               Select Case pwwnd.UiTypInfo
                  Case "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
                     mnProjectWindow.Checked = False
                     ToolbarItemProject.Checked = False
                  Case "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
                     mnCatalogue.Checked = False
                     ToolbarItemDeviceCatalogue.Checked = False
               End Select
            End If
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Posts DoOnAddWindow with e.Window as its argument; DoOnRemoveWindow is posted the same way on
   ''' unload.
   ''' </summary>
   Public Sub UIKernel_WindowLoad(sender As Object, e As QuaneVelEventWindowArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            Me.BeginInvoke(New DoOnAddWindowDelegate(AddressOf DoOnAddWindow), {e.Window})
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   Public Sub UIKernel_WindowUnload(sender As Object, e As QuaneVelEventWindowArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            Me.BeginInvoke(New DoOnRemoveWindowDelegate(AddressOf DoOnRemoveWindow), {e.Window})
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Rebuilds the device menu and toolbar for the node, which may be Nothing. Cut and Copy are
   ''' enabled only if the planning-engineer role flag is set, a node is selected, and its catalogue
   ''' object supports the scan-upload use case. A NullReferenceException is swallowed without being
   ''' shown; any other exception is shown.
   ''' </summary>
   Private Sub DoOnSelectProjectNode(ByVal node As IQuaneVelProjectNode)
      Try
         PWDebug.TraceIn()

         NewDeviceMenu(node)

         UpdateDeviceToolbar(node)

         Dim IsNode As Boolean = Not (node Is Nothing)
         ' AndAlso short-circuits, so a null node or a null catalogue object yields False instead
         ' of throwing.
         Dim IsProducts As Boolean = IsNode AndAlso Not (node.CatalogueObject Is Nothing) AndAlso node.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_SCAN_UPLOAD)
         ' m_UserRoleFlag is indexed by the role's enum value minus one.
         Me.mnCut.Enabled = Me.m_UserRoleFlag(CInt(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER) - 1) And IsNode And IsProducts
         Me.mnCopy.Enabled = Me.m_UserRoleFlag(CInt(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER) - 1) And IsNode And IsProducts
         PWDebug.TraceOut()
      Catch ex As Exception
         If Not TypeOf ex Is NullReferenceException Then
            PWDebug.ShowException(ex)
         End If
      End Try
   End Sub

   ''' <summary>
   ''' Paste needs the planning-engineer role flag and a selected clipboard node.
   ''' </summary>
   Private Sub DoOnSelectClipboardNode(ByVal node As IQuaneVelClipboardNode)
      Try
         PWDebug.TraceIn()
         Dim IsNode As Boolean = Not (node Is Nothing)
         Me.mnPaste.Enabled = Me.m_UserRoleFlag(CInt(QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER) - 1) And IsNode
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Moves the caption subscription from the previously selected node, looked up by
   ''' m_SelectedNodeId, to the new node. Without this, caption changes on a node that is no longer
   ''' selected would keep renaming the Properties item. The subscription change runs on the raising
   ''' thread; only the menu refresh is posted.
   ''' </summary>
   Private Sub Event_SetSelectedProjectNode(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            'das HighliteNodeEvent zurücksetzen wenn bereits ein node selected war
            Dim pwnd As IQuaneVelProjectNode = SOLRIREL.Project.GetProjectNode(m_SelectedNodeId)
            If Not (pwnd Is Nothing) Then
               RemoveHandler pwnd.CaptionEvent, AddressOf Event_NodeCaption
            End If

            pwnd = e.ProjectNode
            'und den event auf den neue selected node anwenden
            If Not (pwnd Is Nothing) Then
               m_SelectedNodeId = CType(pwnd, IQuaneVelDescriptor).Id

               AddHandler e.ProjectNode.CaptionEvent, AddressOf Event_NodeCaption
            Else
               ' An empty id marks that no node is selected, so the next lookup finds no node to
               ' unsubscribe.
               m_SelectedNodeId = ""
            End If

            'das folgende asyncron aufrufen,
            'es ist die einzige Möglichkeit das es auch funktioniert wenn mann zB.: die Highlite
            'Funktion in einem normalen Programm benutzt
            Me.BeginInvoke(New DoOnSelectProjectNodeDelegate(AddressOf DoOnSelectProjectNode), e.ProjectNode)
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Posts DoOnSelectClipboardNode with the new clipboard node; the menu is not touched on the
   ''' raising thread.
   ''' </summary>
   Private Sub Event_SetSelectedClipboardNode(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventActionClipboardNodeArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            'das folgende asyncron aufrufen,
            'es ist die einzige Möglichkeit das es auch funktioniert wenn mann zB.: die Highlite
            'Funktion in einem normalen Programm benutzt
            Me.BeginInvoke(New DoOnSelectClipboardNodeDelegate(AddressOf DoOnSelectClipboardNode), e.ClipboardNode)
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' The sender must be an IQuaneVelProjectNode. Only the first device menu item tagged
   ''' ID_PROPERTIES gets the new caption.
   ''' </summary>
   Private Sub Event_NodeCaption(sender As Object, e As JALREFEN.EventArgs.QuaneVelEventBaseArgs)
      Try
         PWDebug.TraceIn()
         ' Only string tags are compared. With the default text and a node caption "Node1", the
         ' label becomes "&Eigenschaften Node1". This runs on the thread that raised the caption
         ' event.
         For Each it As ToolStripItem In mnDevice.DropDownItems
            If TypeOf it.Tag Is String Then
               If it.Tag = ID_PROPERTIES Then
                  it.Text = m_MenuPropertiesStr & " " & CType(sender, IQuaneVelProjectNode).Caption
                  Exit For
               End If
            End If
         Next
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

#End Region

#Region "IQuaneVelProjectHandler"

   ''' <summary>
   ''' Resets the project menu (False, no id) and refreshes the project toolbar after a project is
   ''' created or opened.
   ''' </summary>
   Private Sub DoOnExchangeProject()
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            UpdateProjectMenu(False, "")
            UpdateProjectToolbar()
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Posts the menu reset only while the form is not being disposed.
   ''' </summary>
   Private Sub Event_NewProject(sender As Object, e As QuaneVelEventActionProjectArgs)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            Me.BeginInvoke(New DoOnExchangeProjectDelegate(AddressOf DoOnExchangeProject))
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

   Private Sub Event_OpenProject(sender As Object, e As QuaneVelEventActionProjectArgs)
      Try
         PWDebug.TraceIn()
         ' Unlike Event_NewProject, this handler posts without a disposal check. BeginInvoke only
         ' posts the update, so PWPO.InitializedFinished below runs before the menu reset does.
         Me.BeginInvoke(New DoOnExchangeProjectDelegate(AddressOf DoOnExchangeProject))

         'To complete the project open steps
         'see QuaneVel.clsProject.CompleteOpenProeject(...)
         '2012-08-14
         PWPO.InitializedFinished()

         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try

   End Sub

   ''' <summary>
   ''' Updates the project menu for a removed node, passing True and the node's id, where a project
   ''' exchange passes False and an empty id.
   ''' </summary>
   Private Sub DoOnRemoveProjectNode(ByVal id As String)
      Try
         PWDebug.TraceIn()
         If Not Me.Disposing And Not Me.IsDisposed Then
            UpdateProjectMenu(True, id)
         End If
         PWDebug.TraceOut()
      Catch ex As Exception
         PWDebug.ShowException(ex)
      End Try
   End Sub

#End Region

End Class

End Namespace
