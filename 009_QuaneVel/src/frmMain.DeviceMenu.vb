' Builds the Device menu, either the main menu's dropdown or another item collection passed in,
' for one project node or for none, and sends menu clicks to the use-case layer. SetDeviceMenu
' clears the target collection and refills it. It adds fixed connect, read, write, add, exchange,
' delete and properties entries, use-case entries from modUseCase.GetMenu, and add-in entries
' through AddAddinDeviceMenu. Each click handler reads the clicked item's Tag and the fields
' m_CurDeviceMenuNode and m_ClickFromDeviceMenu, which the last SetDeviceMenu call stored, so a
' menu must be built before its clicks are handled. UpdateMainDeviceMenu only refreshes the
' connect state of the existing main menu, the status icon and the thread execution state.
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports QuaneVel.frmMain.clsTrReply
Imports QuaneVel.frmMain.Window
Imports JALREFEN
Imports JALREFEN.Classes
Imports JALREFEN.Controls
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports PWUtil5.ButtonLibrary
Imports PWUtil5.ButtonLibrary.ButtonLib

Namespace QuaneVel
Partial Friend Class frmMain
	Inherits PWUtil5.frmBaseForm
	Implements JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Interfaces.IQuaneVelWindow, IPWLanguage

#Region " Menu Device "
	''' <summary>
	''' Rebuilds menucol from scratch for node, which may be Nothing. Enabled states are the product
	''' of connection state, catalogue use-case support, role flags and diagnosis state.
	''' mainmenuflag is stored and later passed to HandleDeviceMenu as its verbose argument.
	''' </summary>
	Private Sub SetDeviceMenu(
	 ByVal menucol As System.Windows.Forms.ToolStripItemCollection,
	 ByVal node As IQuaneVelProjectNode,
	 ByVal mainmenuflag As Boolean)
		' Static locals in an instance method are kept per form instance. A call that arrives
		' while a build is still running returns at once and leaves the menu as it is.
		Static busy As Boolean = False
		Dim displayTyp As QuaneVelEnumWindowDisplayTyp

		If Not busy Then
			busy = True
			Try
				Dim item As System.Windows.Forms.ToolStripItem
				Dim separator As System.Windows.Forms.ToolStripSeparator
				Dim subMenu As System.Windows.Forms.ToolStripMenuItem
				Dim connected As Boolean
				Dim noNode As Boolean = True
				Dim supported As Boolean
				Dim captionSuffix As String
				Dim menuItems As ReadOnlyCollection(Of QuaneVelMenuItem)
				Dim parentItems As Collection
				Dim allowConnect As Boolean
				Dim catalogue As IQuaneVelCatalogueNode = Nothing
				Dim addinPrintMenu As Boolean
				Dim isDevice As Boolean = False
				Dim diagnosisActive As Boolean = False
				Dim nodeId As String

				' The click handlers read these two fields, so they describe whichever menu was
				' built most recently.
				m_CurDeviceMenuNode = node
				m_ClickFromDeviceMenu = mainmenuflag
				allowConnect = True
				If node IsNot Nothing Then
					nodeId = CType(node, IQuaneVelDescriptor).Id
					catalogue = node.CatalogueObject
					noNode = False
					' Both the online and the offline connected states count as connected. Any
					' other state leaves Connect available.
					connected = node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE
					isDevice = node.NodeTyp = QuaneVelEnumProjectNodeTyp.ID_DEVICE
					diagnosisActive = modGlobalVariables.SOLRIREL.Diagnosis.Active
				Else
					' With no node there is no catalogue to ask, so the connect state comes from
					' IsAtLeastOneNodeConnected instead.
					connected = IsAtLeastOneNodeConnected(allowConnect)
				End If

				' Old items are dropped together with the handlers attached to them. Every call
				' starts from an empty collection.
				menucol.Clear()

				If Not noNode Then
					If catalogue IsNot Nothing Then
						supported = catalogue.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_CONNECT)
					Else
						supported = False
					End If
				Else
					' With no node, support is assumed, so Connect and Disconnect depend only on
					' connected and allowConnect.
					supported = True
				End If

				item = New System.Windows.Forms.ToolStripMenuItem(m_MenuConnectStr, imgIcons16.Images(C_IMAGEINDEX_CONNECT))
				item.Tag = ID_CONNECT
				' Example: a node that is connected online and whose catalogue supports ID_CONNECT
				' gets Connect disabled and Disconnect enabled. A node with no catalogue gets both
				' disabled.
				item.Enabled = Not connected And allowConnect And supported
				AddHandler item.Click, AddressOf mnDevice_Click
				menucol.Add(item)

				item = New System.Windows.Forms.ToolStripMenuItem(m_MenuDisconnectStr, imgIcons16.Images(C_IMAGEINDEX_DISCONNECT))
				item.Tag = ID_DISCONNECT
				item.Enabled = connected And allowConnect And supported
				AddHandler item.Click, AddressOf mnDevice_Click
				menucol.Add(item)

				If Not noNode Then
					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)

					' The device-state entry appears only when the node implements
					' IQuaneVelProjectNodeDiagnosis with a nonzero DiagnosisSource. Even then it
					' is enabled only for a connected node of type ID_DEVICE.
					supported = False
					If node IsNot Nothing Then
						Dim diagNode As IQuaneVelProjectNodeDiagnosis = TryCast(node, IQuaneVelProjectNodeDiagnosis)
						If diagNode IsNot Nothing Then
							supported = diagNode.DiagnosisSource <> 0
						End If
					End If
					If supported Then
						item = New System.Windows.Forms.ToolStripMenuItem(m_MenuGetDeviceStateStr)
						item.Tag = ID_GET_DEVICE_STATE
						item.Enabled = connected And isDevice
						AddHandler item.Click, AddressOf mnDevice_Click
						menucol.Add(item)
					End If

					If catalogue IsNot Nothing Then
						supported = catalogue.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_UPLOAD)
					Else
						supported = False
					End If
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuReadDeviceStr, imgIcons16.Images(C_IMAGEINDEX_READDEVICE))
					item.Tag = ID_READDEVICE
					' Read uses role flag 0 and write uses role flag 2. Add, exchange and delete
					' further down use role flag 3.
					item.Enabled = supported And m_UserRoleFlag(0)
					AddHandler item.Click, AddressOf mnDevice_Click
					menucol.Add(item)

					If catalogue IsNot Nothing Then
						supported = catalogue.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_DOWNLOAD)
					Else
						supported = False
					End If
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuWriteDeviceStr, imgIcons16.Images(C_IMAGEINDEX_WRITEDEVICE))
					item.Tag = ID_WRITEDEVICE
					item.Enabled = supported And m_UserRoleFlag(2)
					AddHandler item.Click, AddressOf mnDevice_Click
					menucol.Add(item)

					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)

					' Turns the flat use-case list into a tree. parentItems maps each descriptor
					' Id to the item built for it, so a parent must come before its children in
					' the list. A child whose parent Id is not yet in the Collection, or an Id
					' added twice, makes the Collection throw.
					menuItems = modUseCase.GetMenu(node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE)
					If menuItems IsNot Nothing Then
						parentItems = New Collection()
						For Each menuItem As QuaneVelMenuItem In menuItems
							' A caption of "-" becomes a separator with no click handler. Its Tag
							' still holds the use-case item.
							If menuItem.Caption = "-" Then
								item = New System.Windows.Forms.ToolStripSeparator()
							Else
								item = New System.Windows.Forms.ToolStripMenuItem(menuItem.Caption)
								DirectCast(item, System.Windows.Forms.ToolStripMenuItem).Checked = menuItem.Checked
								AddHandler item.Click, AddressOf mnDevice_Click
							End If
							item.Enabled = menuItem.Enabled
							item.Tag = menuItem
							If menuItem.Parent Is Nothing Then
								menucol.Add(item)
							Else
								Dim parentItem As System.Windows.Forms.ToolStripMenuItem = CType(parentItems(CType(menuItem.Parent, IQuaneVelDescriptor).Id), System.Windows.Forms.ToolStripMenuItem)
								' An item that receives children loses its click handler, so
								' clicking it only opens its dropdown instead of running an
								' action.
								RemoveHandler parentItem.Click, AddressOf mnDevice_Click
								parentItem.DropDownItems.Add(item)
							End If
							parentItems.Add(item, CType(menuItem, IQuaneVelDescriptor).Id)
						Next
					End If

					' Add-in entries of the main device type follow the use-case entries directly,
					' because no separator is requested.
					AddAddinDeviceMenu(menucol, node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_MAIN, False, True)

					' The print entry starts disabled. Only the use-case print menu below can
					' enable it, either as a single action or as a dropdown.
					supported = False
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuPrintStr)
					item.Tag = ID_PRINT
					item.Enabled = supported And Not noNode
					AddHandler item.Click, AddressOf mnDevicePrint_Click
					menucol.Add(item)
					subMenu = DirectCast(item, System.Windows.Forms.ToolStripMenuItem)

					addinPrintMenu = False
					' addinPrintMenu becomes True as soon as one add-in returns a non-empty print
					' menu. The loop stops at that add-in.
					For Each addin As clsAddinWrapper In modGlobalVariables.ADDINCol
						menuItems = modUseCase.GetAddinMenu(addin.Addin, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, node)
						If menuItems IsNot Nothing Then
							addinPrintMenu = menuItems.Count > 0
							If menuItems.Count > 0 Then
								Exit For
							End If
						End If
					Next

					menuItems = modUseCase.GetMenu(node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT)
					If menuItems IsNot Nothing Then
						' Example: exactly one use-case print item and no add-in print items makes
						' the print entry itself that action, through its Tag and
						' mnDevicePrint_Click. Three items turn it into a dropdown instead.
						If menuItems.Count = 1 And Not addinPrintMenu Then
							subMenu.Tag = menuItems(0)
							subMenu.Enabled = True
						ElseIf menuItems.Count > 1 Then
							subMenu.Enabled = True
							parentItems = New Collection()
							For Each menuItem As QuaneVelMenuItem In menuItems
								If menuItem.Caption = "-" Then
									item = New System.Windows.Forms.ToolStripSeparator()
								Else
									item = New System.Windows.Forms.ToolStripMenuItem(menuItem.Caption)
									DirectCast(item, System.Windows.Forms.ToolStripMenuItem).Checked = menuItem.Checked
									AddHandler item.Click, AddressOf mnDevicePrint_Click
								End If
								item.Enabled = menuItem.Enabled
								item.Tag = menuItem
								If menuItem.Parent Is Nothing Then
									' Once the print entry has a top-level child it only opens its
									' dropdown, so its own click handler is removed.
									RemoveHandler subMenu.Click, AddressOf mnDevicePrint_Click
									subMenu.DropDownItems.Add(item)
								Else
									Dim parentItem As System.Windows.Forms.ToolStripMenuItem = CType(parentItems(CType(menuItem.Parent, IQuaneVelDescriptor).Id), System.Windows.Forms.ToolStripMenuItem)
									RemoveHandler parentItem.Click, AddressOf mnDevicePrint_Click
									parentItem.DropDownItems.Add(item)
								End If
								parentItems.Add(item, CType(menuItem, IQuaneVelDescriptor).Id)
							Next
						End If
					End If
					If addinPrintMenu Then
						' Add-in print entries go into the print dropdown, after a separator if
						' the dropdown already holds use-case items.
						AddAddinDeviceMenu(subMenu.DropDownItems, node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_PRINT, True, True)
					End If

					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)

					' Additional functions is always enabled and has no click handler of its own.
					' It serves only as the parent of the dropdown filled below.
					supported = True
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuAdditionalFuncStr)
					item.Tag = ID_ADDITIONALFUNCS
					item.Enabled = supported
					menucol.Add(item)
					subMenu = DirectCast(item, System.Windows.Forms.ToolStripMenuItem)

					menuItems = modUseCase.GetMenu(node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL)
					If menuItems IsNot Nothing Then
						parentItems = New Collection()
						For Each menuItem As QuaneVelMenuItem In menuItems
							If menuItem.Caption = "-" Then
								item = New System.Windows.Forms.ToolStripSeparator()
							Else
								item = New System.Windows.Forms.ToolStripMenuItem(menuItem.Caption)
								DirectCast(item, System.Windows.Forms.ToolStripMenuItem).Checked = menuItem.Checked
								AddHandler item.Click, AddressOf mnDevice_Click
							End If
							item.Enabled = menuItem.Enabled
							item.Tag = menuItem
							If menuItem.Parent Is Nothing Then
								subMenu.DropDownItems.Add(item)
								' Removing a handler that was never added does nothing, so this is
								' harmless for the Additional functions entry.
								RemoveHandler subMenu.Click, AddressOf mnDevice_Click
							Else
								Dim parentItem As System.Windows.Forms.ToolStripMenuItem = CType(parentItems(CType(menuItem.Parent, IQuaneVelDescriptor).Id), System.Windows.Forms.ToolStripMenuItem)
								RemoveHandler parentItem.Click, AddressOf mnDevice_Click
								parentItem.DropDownItems.Add(item)
							End If
							parentItems.Add(item, CType(menuItem, IQuaneVelDescriptor).Id)
						Next
					End If
					' Each AddAddinDeviceMenu call adds one separator before its first add-in
					' entry, and only when the target collection already has items.
					AddAddinDeviceMenu(subMenu.DropDownItems, node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_ADDITIONAL, True, True)
					AddAddinDeviceMenu(menucol, node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE, True, True)

					' A trailing separator closes a non-empty Additional functions dropdown. An
					' empty one gets no separator.
					If subMenu.DropDownItems.Count > 0 Then
						separator = New System.Windows.Forms.ToolStripSeparator()
						separator.Tag = ""
						separator.Enabled = True
						subMenu.DropDownItems.Add(separator)
					End If

					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)
				Else
					' Without a node, the menu holds only connect, disconnect, add-in main entries
					' and Add.
					AddAddinDeviceMenu(menucol, node, QuaneVelEnumMenuTyp.ID_MENU_DEVICE_MAIN, True, True)

					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)
				End If

				supported = True
				If Not noNode Then
					If catalogue IsNot Nothing Then
						' With a node, Add needs a catalogue that lists at least one supported
						' protocol. Without a node, only role flag 3 decides.
						supported = catalogue.SupportedProtocols.Count > 0
					Else
						supported = False
					End If
				End If
				item = New System.Windows.Forms.ToolStripMenuItem(m_MenuAddStr, imgIcons16.Images(C_IMAGEINDEX_ADDDEVICE))
				item.Tag = ID_ADD
				item.Enabled = supported And m_UserRoleFlag(3)
				AddHandler item.Click, AddressOf mnDevice_Click
				menucol.Add(item)

				If Not noNode Then
					If isDevice Then
						If catalogue IsNot Nothing Then
							supported = catalogue.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_EXCHANGENODE)
						Else
							supported = False
						End If
						' Exchange stays allowed for a device with no children. If it has
						' children, the first one must be a channel and no child may have children
						' of its own. Example: two empty channels keep it enabled, while one
						' channel holding a module disables it.
						If supported AndAlso node.Children.Count > 0 Then
							If node.Children(0).NodeTyp = QuaneVelEnumProjectNodeTyp.ID_CHANNEL Then
								For Each child As IQuaneVelProjectNode In node.Children
									If child.Children.Count > 0 Then
										supported = False
										Exit For
									End If
								Next
							Else
								supported = False
							End If
						End If
						item = New System.Windows.Forms.ToolStripMenuItem(m_MenuExchangeStr)
						item.Tag = ID_EXCHANGE
						' Exchange and delete are also disabled while the global diagnosis is
						' active.
						item.Enabled = supported And m_UserRoleFlag(3) And Not diagnosisActive
						AddHandler item.Click, AddressOf mnDevice_Click
						menucol.Add(item)
					End If

					If catalogue IsNot Nothing Then
						supported = catalogue.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_DELETE)
					Else
						supported = False
					End If
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuDeleteStr, imgIcons16.Images(C_IMAGEINDEX_DELETEDEVICE))
					item.Tag = ID_DELETE
					item.Enabled = supported And m_UserRoleFlag(3) And Not diagnosisActive
					AddHandler item.Click, AddressOf mnDevice_Click
					menucol.Add(item)

					If node IsNot Nothing Then
						' Properties is offered only when a properties user-interface ProgId is
						' found for the node, meaning the lookup returns a non-empty string.
						supported = modUseCase.GetUserInterfaceProgId(node, QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "", displayTyp, False) <> ""
					Else
						supported = False
					End If
				Else
					supported = False
				End If

				If supported Then
					separator = New System.Windows.Forms.ToolStripSeparator()
					separator.Tag = ""
					separator.Enabled = True
					menucol.Add(separator)

					supported = True
					If node IsNot Nothing Then
						' The node caption is appended after a space, so the entry reads as the
						' properties text followed by the node's caption.
						captionSuffix = " " & node.Caption
					Else
						captionSuffix = ""
					End If
					item = New System.Windows.Forms.ToolStripMenuItem(m_MenuPropertiesStr & captionSuffix)
					item.Tag = ID_PROPERTIES
					item.Enabled = supported
					AddHandler item.Click, AddressOf mnDevice_Click
					menucol.Add(item)
				End If

			Catch ex As System.Exception
				Throw ex
			Finally
				' Resetting the guard in Finally means a failed build does not block every later
				' rebuild.
				busy = False
			End Try
		End If
	End Sub

	''' <summary>
	''' Appends every add-in's entries of menu type typ to menucol and returns True if at least one
	''' entry was added. Each add-in gets its own parentItems, so parent lookups never cross
	''' add-ins. When addhandlerflag is False the items get no click handlers.
	''' </summary>
	Private Function AddAddinDeviceMenu(
	 ByVal menucol As System.Windows.Forms.ToolStripItemCollection,
	 ByRef node As IQuaneVelProjectNode,
	 ByVal typ As QuaneVelEnumMenuTyp,
	 ByVal bAddSeparator As Boolean,
	 ByVal addhandlerflag As Boolean) As Boolean
		Dim added As Boolean = False
		' A separator is requested only if the target already holds items. It is added lazily
		' before the first entry, so an add-in list with no entries adds nothing.
		bAddSeparator = bAddSeparator And menucol.Count > 0
		Dim item As System.Windows.Forms.ToolStripItem
		Dim separator As System.Windows.Forms.ToolStripSeparator
		Dim parentItem As System.Windows.Forms.ToolStripMenuItem
		Dim menuItems As ReadOnlyCollection(Of QuaneVelMenuItem)
		Dim parentItems As Collection
		Dim addin As clsAddinWrapper

		For Each addin In modGlobalVariables.ADDINCol
			menuItems = modUseCase.GetAddinMenu(addin.Addin, typ, node)
			If menuItems IsNot Nothing Then
				parentItems = New Collection()
				For Each menuItem As QuaneVelMenuItem In menuItems
					If bAddSeparator Then
						separator = New System.Windows.Forms.ToolStripSeparator()
						separator.Tag = ""
						separator.Enabled = True
						menucol.Add(separator)
						bAddSeparator = False
					End If
					added = True
					If menuItem.Caption = "-" Then
						item = New System.Windows.Forms.ToolStripSeparator()
					Else
						item = New System.Windows.Forms.ToolStripMenuItem(menuItem.Caption)
						DirectCast(item, System.Windows.Forms.ToolStripMenuItem).Checked = menuItem.Checked
						If addhandlerflag Then
							' The handler is bound to this add-in's wrapper, so each add-in
							' receives only clicks on its own entries.
							AddHandler item.Click, AddressOf addin.Menu_Click
						End If
					End If
					With item
						.Enabled = menuItem.Enabled
						' The Tag pairs the add-in's Id with its menu item, which lets the
						' add-in's click handler identify both the source and the entry.
						.Tag = New clsAddinMenu(CType(addin.Addin, IQuaneVelDescriptor).Id, menuItem)
						If menuItem.Icon IsNot Nothing Then
							.Image = menuItem.Icon.ToBitmap()
						End If
					End With
					If menuItem.Parent Is Nothing Then
						menucol.Add(item)
					Else
						parentItem = CType(parentItems(CType(menuItem.Parent, IQuaneVelDescriptor).Id), System.Windows.Forms.ToolStripMenuItem)
						If addhandlerflag Then
							' As in SetDeviceMenu, a parent that receives children stops reacting
							' to clicks and only opens its dropdown.
							RemoveHandler parentItem.Click, AddressOf addin.Menu_Click
						End If
						parentItem.DropDownItems.Add(item)
					End If
					parentItems.Add(item, CType(menuItem, IQuaneVelDescriptor).Id)
				Next
			End If
		Next
		Return added
	End Function

	''' <summary>
	''' String tags are the fixed ID_ commands. QuaneVelMenuItem tags are use-case entries. Tags of
	''' any other type are ignored.
	''' </summary>
	Private Sub HandleDeviceMenu(ByVal cmd As Object, ByVal node As IQuaneVelProjectNode, Optional ByVal verbose As Boolean = False)
		Dim menuItem As QuaneVelMenuItem
		If TypeOf cmd Is String Then
			Select Case cmd
				Case ID_EDITDEVICE
					modUseCase.ShowDeviceEditWindow(node)
				Case ID_PROPERTIES
					modUseCase.ShowDevicePropertiesWindow(node)
				Case ID_CONNECT
					modUseCase.ConnectDevice(node)
				Case ID_DISCONNECT
					modUseCase.DisconnectDevice(node)
				Case ID_ADD
					modUseCase.AddDevice(node)
				Case ID_EXCHANGE
					' Exchange acts on the currently selected project node, not on the node
					' argument, and starts the operation with a fresh GUID.
					CType(modGlobalVariables.PWPO, IQuaneVelUIKernelAction).BeginExchangeProjectNode(clsGuid.GetGuid(False), modGlobalVariables.SOLRIREL.SelectedProjectNode, Nothing, Nothing)
				Case ID_DELETE
					modUseCase.DeleteDevice(node, True)
				Case ID_WRITEDEVICE
					' verbose comes from m_ClickFromDeviceMenu, so only downloads started from a
					' menu built with mainmenuflag True run verbose.
					modUseCase.DownloadDevice(node, verbose)
				Case ID_READDEVICE
					modUseCase.UploadDevice(node)
				Case ID_GET_DEVICE_STATE
					modUseCase.DiagnosisScanSelectedNode(node)
			End Select
		ElseIf TypeOf cmd Is QuaneVelMenuItem Then
			menuItem = CType(cmd, QuaneVelMenuItem)
			' A use-case entry is run generically through its UiTyp and UiTypInfo, not through a
			' fixed command.
			modGlobalVariables.PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid(False), node, menuItem.UiTyp, menuItem.UiTypInfo)
		End If
	End Sub

	''' <summary>
	''' Brings the existing main Device menu's Connect and Disconnect entries, the status icon and
	''' the thread execution state in line with the selected node.
	''' </summary>
	Private Sub UpdateMainDeviceMenu()
		Dim item As System.Windows.Forms.ToolStripMenuItem
		Dim supported As Boolean
		Dim node As IQuaneVelProjectNode
		Dim connected As Boolean = False

		supported = True
		node = modGlobalVariables.SOLRIREL.SelectedProjectNode
		If node Is Nothing Then
			connected = IsAtLeastOneNodeConnected(False)
		Else
			If node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE Then
				connected = True
			End If
			' Unlike SetDeviceMenu, a selected node that is not connected still counts as
			' connected when any other node is connected.
			If Not connected Then
				connected = IsAtLeastOneNodeConnected(False)
			End If
			If node.CatalogueObject Is Nothing Then
				' A selected node without a catalogue disables both Connect and Disconnect. With
				' no selected node both stay governed by connected alone.
				supported = False
			Else
				supported = node.CatalogueObject.UseCaseSupported(QuaneVelEnumDeviceUseCase.ID_CONNECT)
			End If
		End If

		' Only the first item tagged ID_CONNECT and the first tagged ID_DISCONNECT are updated.
		' The rest of the menu keeps the state from its last build.
		For Each item In mnDevice.DropDownItems
			If item.Tag = ID_CONNECT Then
				item.Enabled = supported And Not connected
				Exit For
			End If
		Next
		For Each item In mnDevice.DropDownItems
			If item.Tag = ID_DISCONNECT Then
				item.Enabled = supported And connected
				Exit For
			End If
		Next

		If connected Then
			' Image index 0 of imgConnectState shows the connected state and index 1 the
			' disconnected state.
			stiConnectState.Image = imgConnectState.Images(0)
		Else
			stiConnectState.Image = imgConnectState.Images(1)
		End If

		' m_Connected keeps the last computed state for use outside this method.
		m_Connected = connected
		Try
			If m_Connected Then
				SetThreadExecutionState(&H80000001UI)
			Else
				' Under the Windows API, calling with ES_CONTINUOUS alone replaces any continuous
				' request set by the call above.
				SetThreadExecutionState(ES_CONTINUOUS)
			End If
		Catch ex As EntryPointNotFoundException
			' Mono on Linux has no such call; the system is not asked to stay awake.
		End Try
	End Sub

	''' <summary>
	''' cmd must be a QuaneVelMenuItem, otherwise CType throws.
	''' </summary>
	Private Sub HandleDevicePrintMenu(ByVal cmd As Object, ByVal node As IQuaneVelProjectNode)
		Dim menuItem As QuaneVelMenuItem = CType(cmd, QuaneVelMenuItem)
		' Print actions go to modUseCase.DevicePrint instead of the generic project-node action
		' used by HandleDeviceMenu.
		modUseCase.DevicePrint(node, menuItem.UiTyp, menuItem.UiTypInfo)
	End Sub

	Private Sub HandlePlantMenu(ByVal cmd As Object, ByVal node As IQuaneVelPlantNode)
		Dim menuItem As QuaneVelMenuItem
		If TypeOf cmd Is String Then
			' String commands map to actions on the whole plant node, covering its devices, its
			' icon and its diagnosis scan.
			Select Case cmd
				Case ID_PLANTCONNECT
					modUseCase.ConnectPlantDevices(node)
				Case ID_PLANTDISCONNECT
					modUseCase.DisconnectPlantDevices(node)
				Case ID_PLANTADD
					modUseCase.AddPlantNode(node)
				Case ID_PLANTDELETE
					modUseCase.DeletePlantNode(node, True)
				Case ID_PLANTREADDEVICE
					modUseCase.UploadPlantDevices(node)
				Case ID_PLANTWRITEDEVICE
					modUseCase.DownloadPlantDevices(node)
				Case ID_PLANTICONDELETE
					modUseCase.DeletePlantIcon(node, True)
				Case ID_PLANTICONADD
					modUseCase.AddPlantIcon(node)
				Case ID_READ_DEVICE_STATES
					modUseCase.DiagnosisScanPlantNode(node)
			End Select
		ElseIf TypeOf cmd Is QuaneVelMenuItem Then
			menuItem = CType(cmd, QuaneVelMenuItem)
			' Menu item actions require the plant node to also implement IQuaneVelProjectNode.
			' Otherwise the cast throws.
			modGlobalVariables.PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid(False), CType(node, IQuaneVelProjectNode), menuItem.UiTyp, menuItem.UiTypInfo)
		End If
	End Sub

	Private Sub mnDevicePrint_Click(
	 ByVal eventSender As System.Object,
	 ByVal eventArgs As System.EventArgs)
		Dim Item As System.Windows.Forms.ToolStripMenuItem
		Item = CType(eventSender, System.Windows.Forms.ToolStripMenuItem)
		' The node comes from the last SetDeviceMenu call, not from the sender, so the menu must
		' have been built for the node being acted on.
		HandleDevicePrintMenu(Item.Tag, m_CurDeviceMenuNode)
	End Sub

	Private Sub mnDeviceMain_DropDownOpening(
	 ByVal eventSender As Object,
	 ByVal eventArgs As System.EventArgs)
		Try
			PWDebug.TraceIn()

			' The main menu is rebuilt every time it opens, for m_DeviceMenuNode and with
			' mainmenuflag True. Clicks from it therefore pass verbose as True.
			SetDeviceMenu(Me.mnDevice.DropDownItems, m_DeviceMenuNode, True)
			PWDebug.TraceOut(Nothing)

		Catch ex As System.Exception
			' Exceptions are shown to the user instead of propagating out of the event handler.
			PWDebug.ShowException(ex)
		End Try
	End Sub

	Private Sub mnDevice_Click(
	  ByVal eventSender As System.Object,
	  ByVal eventArgs As System.EventArgs)
		Try
			PWDebug.TraceIn()

			Dim Item As System.Windows.Forms.ToolStripMenuItem
			Item = CType(eventSender, System.Windows.Forms.ToolStripMenuItem)
			' Both the Tag and the node were fixed when the menu was built. A separator never
			' reaches here because it gets no click handler.
			HandleDeviceMenu(Item.Tag, m_CurDeviceMenuNode, m_ClickFromDeviceMenu)

			PWDebug.TraceOut(Nothing)

		Catch ex As System.Exception
			PWDebug.ShowException(ex)
		End Try
	End Sub

#End Region  'Menu Device


End Class
End Namespace
