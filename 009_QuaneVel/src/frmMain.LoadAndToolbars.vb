' Startup, shutdown, project-node tracking and toolbar handling for the main MDI window. OnLoad
' builds status bar, menus and toolbars, attaches kernel and project event handlers, and reads the
' recent-file list. It then restores the window and docking layout, or opens a project or
' template, and joins every registered tool strip. timStartup finishes the work once the form is
' shown. Tool strips are kept in m_ToolBarList by unique name, and m_ToolbarInitialized decides
' whether AddSafeToolBar joins a new strip at once or leaves it for OnLoad. LayoutIsLoading
' suspends node tracking while layouts are applied.
Imports System.Drawing.Text
Imports Microsoft.Win32
Imports QuaneVel.Print
Imports QuaneVel.WorkSpaces
Imports JALREFEN
Imports JALREFEN.Archiv
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports PWWorkSpaces

Namespace QuaneVel
Partial Friend Class frmMain
    Inherits frmBaseForm
    Implements IQuaneVelDescriptor
    Implements IQuaneVelWindow
    Implements IPWLanguage

#Region "Member variables"
#End Region

#Region "Methods overrides and event handlers"
	''' <summary>
	''' Order matters: the renderer is chosen before menus and toolbars are built, the saved window
	''' size is applied before the docking layout, and the toolbar list is joined into the panel
	''' only after any project has been opened.
	''' </summary>
	Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
		MyBase.OnLoad(e)

		m_RestoreScreenPosition = GetScreenPosition(Me)

		'Benutzerrolle für dependency-injection setzen
		m_UserRoleFlag(0) = PWUA.UserRole >= 1
		' The flags are cumulative with index 0: a user role of 3 sets indexes 0 to 2 True and
		' indexes 3 and 4 False; a role of 0 or below leaves all five False.
		m_UserRoleFlag(1) = PWUA.UserRole >= 2
		m_UserRoleFlag(2) = PWUA.UserRole >= 3
		m_UserRoleFlag(3) = PWUA.UserRole >= 4
		m_UserRoleFlag(4) = PWUA.UserRole >= 5

		System.Windows.Forms.ToolStripManager.VisualStylesEnabled = True
        ' Only the exact machine setting "System" selects the system renderer; any other value,
        ' including a missing one that yields "", gives Professional. AddToolStrip later copies
        ' the panel's mode onto each strip.
        If clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "PWPO", "RenderMode", "") = "System" Then

            System.Windows.Forms.ToolStripManager.RenderMode = Windows.Forms.ToolStripManagerRenderMode.System
        Else
            System.Windows.Forms.ToolStripManager.RenderMode = Windows.Forms.ToolStripManagerRenderMode.Professional

        End If
		m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        SetupStatusbar()
		SetupMenus()
		SetupToolbars()

		'Mdiclient ermitteln
		For Each srcitem As Control In MyBase.Controls
			' The first MdiClient among the form's own controls is taken; if there is none,
			' m_MdiClient is not set here.
			If TypeOf srcitem Is MdiClient Then
				m_MdiClient = CType(srcitem, MdiClient)
				m_MdiClient.BackColor = Color.White
				Exit For
			End If
		Next

		' Missing error-indicator settings fall back to an empty add-in id, UI type 0 and empty
		' type info.
		m_ErrorMonitorAddinId = CStr(clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "ErrorIndicator", "Addin", ""))
		m_ErrorMonitorAddinUiTyp = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "ErrorIndicator", "UiTyp", 0)
		m_ErrorMonitorAddinUiTypInfo = CStr(clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath, "ErrorIndicator", "UiTypInfo", ""))

		' These handlers are attached before any project or template is opened further down, so
		' events raised by that opening already reach the form.
		AddHandler PWPOUiKernel.WindowLoadEvent, AddressOf UIKernel_WindowLoad
		AddHandler PWPOUiKernel.WindowUnloadEvent, AddressOf UIKernel_WindowUnload

		AddHandler SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Event_SetSelectedProjectNode
		AddHandler SOLRIREL.SetSelectedClipboardNodeEvent, AddressOf Event_SetSelectedClipboardNode
		AddHandler SOLRIRELAction.NewProjectEvent, AddressOf Event_NewProject
		AddHandler SOLRIRELAction.OpenProjectEvent, AddressOf Event_OpenProject
		AddHandler SOLRIREL.Project.NameChangeEvent, AddressOf Project_NameChanged
		AddHandler SOLRIREL.Project.AddProjectNodeEvent, AddressOf Project_AddProjectNode
		AddHandler SOLRIREL.Project.ChangedEvent, AddressOf Project_Changed
		AddHandler SOLRIREL.Project.ConnectNodeEvent, AddressOf Project_ConnectDisconnectNode
		AddHandler SOLRIREL.Project.DisconnectNodeEvent, AddressOf Project_ConnectDisconnectNode
		AddHandler SOLRIREL.Project.RemoveProjectNodeEvent, AddressOf Project_RemoveProjectNode

		AddHandler SOLRIREL.Plant.ChangedEvent, AddressOf Plant_Changed
		AddHandler PWPOUiKernel.ProgramParameter.SetParameterEvent, AddressOf Parameter_Set

		MainLanguage.Add(Me)

        ' QuaneVel worker will entfernen
        m_InstanceCommunicationWindow = New frmInstanceCommunicationWindow(m_SingleInstanceMutexId)
        ' Show creates the window and its handle; setting Visible to False right after keeps it
        ' out of sight while the handle stays alive.
        m_InstanceCommunicationWindow.Show()

        m_InstanceCommunicationWindow.Visible = False

		'EDD change: Set most recently used files for recent files menu
		Dim Copies As Integer
		Dim RecentFileCount As Integer
		Dim recentFile As String
		Dim projectFile As String = ""
		Dim foundcount As Integer
		Dim isPW5 As Boolean
		Copies = 1
		RecentFileCount = 1
		' FILE1, FILE2, ... are read until the first empty entry; only .PW6 and .PW5 names, in any
		' case, are kept, in m_RecentFiles(1) up to (5). Example: FILE1=a.pw6, FILE2=b.txt,
		' FILE3=c.PW5, FILE4 empty gives (1)=a.pw6, (2)=c.PW5. Skipped names still advance Copies,
		' and the loop stops after the fifth kept file.
		Do
			recentFile = clsRegistry.GetSettingExt(QuaneVelSystemInformation.LocalMachineRegistryPath, "PREVIOUSFILES", "FILE" + Trim(Str(Copies)), "")
			If recentFile = "" Then Exit Do

			isPW5 = False
			' GetExtension can throw on a name with invalid path characters; such an entry counts
			' as not a project file and is skipped.
			Try
				If String.Compare(System.IO.Path.GetExtension(recentFile), ".PW6", True) = 0 OrElse
				String.Compare(System.IO.Path.GetExtension(recentFile), ".PW5", True) = 0 Then

					isPW5 = True

				End If
			Catch ex As Exception
			End Try


			If isPW5 Then
				m_RecentFiles(RecentFileCount) = recentFile
				RecentFileCount = RecentFileCount + 1
				If RecentFileCount > 5 Then Exit Do

			End If
			Copies = Copies + 1

		Loop

		UpdateRecentFiles()


		AddHandler SOLRIRELError.AcknowledgeEvent, AddressOf ErrorHandler_Acknowledge
		AddHandler SOLRIRELError.AddEvent, AddressOf ErrorHandler_Add
		AddHandler SOLRIRELError.ClearEvent, AddressOf ErrorHandler_Clear

		' Tabbed MDI is on only when neither exclusive add-in mode nor the classic view parameter
		' is set.
		TabbedMDI = (Not m_ExclusiveAddinMode And Not ProgramParameterClassicView.Value)

		Dim cmdline As clsCmdLineEntry
		' A PROT command-line entry turns on file logging of the log into the path given as its
		' value.
		cmdline = m_CmdLine.GetCmdLineEntry("PROT")
		If Not cmdline Is Nothing Then
			m_FileLog = New clsFileLogging(SOLRIREL.Log, cmdline.Value)
		End If
		If Not DefaultViewFlag Then
			If Not m_CmdLine.GetCmdLineEntry("DEFAULTVIEW") Is Nothing Then
				DefaultViewFlag = True
			End If
		End If
		' The saved size is set before the docking layout is restored, so that the layout comes back
		' in the window it was saved in; Mono keeps no size set on the minimized window.
		If Not m_SeamlessMode Then
			Me.WindowState = FormWindowState.Normal
			WindowRestoreScreenPosition(Me)
		End If
		' In default view the three view parameters are reset and applied, and the saved docking
		' layout, last project, PROJECT and TEMPLATE handling are all skipped.
		If DefaultViewFlag Then
			ProgramParameterShowStatusbar.ResetToDefault()
			ProgramParameterShowMenubar.ResetToDefault()
			ProgramParameterClassicView.ResetToDefault()
			Me.DoOnSetParameter()
		Else

			If Not m_ExclusiveAddinMode Then
				' A loaded docking layout tries the tabbed layout first and otherwise a classic
				' MDI layout, which switches TabbedMDI off. Empty pages and contents are removed
				' in either case; with no docking layout the two standard windows are opened by
				' class id instead.
				Dim bDockingLayoutLoaded As Boolean = clsProfile.LoadDockingLayout()
				If bDockingLayoutLoaded Then
					If clsProfile.LoadTabbedLayout() Then
						UpdateTabManager(False)
					ElseIf clsProfile.IsLoadableClassicMDILayout() Then
						TabbedMDI = False
						ProfileCol.InitClassicMDIProfile(Nothing).LoadClassicMDILayout()
					End If
				End If
				RemoveEmptyTabPages()
				RemoveEmptyContents()

				If Not bDockingLayoutLoaded Then
					'Tagesfenster / Problemfenster
					PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), Me, Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}", Nothing, Nothing)
					PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), Me, Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}", Nothing, Nothing)
				End If
			End If

			' Precedence: the last project only outside sandbox mode with project reload on; a
			' PROJECT entry overrides it, and a non-empty TEMPLATE wins over both. Any MANU, EP or
			' ADDIN entry suppresses opening altogether.
			If Not SandboxMode AndAlso (ProgramParameterProjectReload.Value And LastProject <> "") Then
				projectFile = LastProject
			End If
			cmdline = m_CmdLine.GetCmdLineEntry("PROJECT")
			If Not cmdline Is Nothing Then projectFile = cmdline.Value

			Dim ArgTemplate As String = ""
			cmdline = m_CmdLine.GetCmdLineEntry("TEMPLATE")
			If Not cmdline Is Nothing Then
				ArgTemplate = cmdline.Value
			End If
			Dim ArgManu As clsCmdLineEntry = Nothing
			Dim ArgAddin As clsCmdLineEntry = Nothing
			Dim ArgEP As clsCmdLineEntry = Nothing
			ArgManu = m_CmdLine.GetCmdLineEntry("MANU")
			ArgEP = m_CmdLine.GetCmdLineEntry("EP")
			ArgAddin = m_CmdLine.GetCmdLineEntry("ADDIN")


			If ArgManu Is Nothing And ArgEP Is Nothing And ArgAddin Is Nothing Then

				Dim res As IAsyncResult = Nothing

				If ArgTemplate <> "" Then
					If clsFile.FileExist(ArgTemplate) Then
						' Clearing m_PreformInitializedFinished before the open keeps the startup
						' wizard and InitializedFinished from running later, in the exclusive
						' block below and in timStartup_Tick. A file that does not exist leaves
						' the flag and the open untouched.
						m_PreformInitializedFinished = False
						res = SOLRIRELAction.BeginOpenTemplate(clsGuid.GetGuid(False), ArgTemplate, Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, Nothing, Nothing)
						If Not res Is Nothing Then
							Dim frf As Boolean
							Try
								' An exception from the end call is shown and leaves frf False.
								frf = SOLRIRELAction.EndOpenTemplate(res)
							Catch ex As Exception
								PWDebug.ShowException(ex, "OpenTemplate")
							End Try

							If frf AndAlso ProgramParameterReloadProjectLayout.Value Then
							End If
						End If
					End If
				ElseIf projectFile <> "" Then
					If clsFile.FileExist(projectFile) Then
						m_PreformInitializedFinished = False
						' As with the template, the flag is cleared before the project open
						' begins.
						res = SOLRIRELAction.BeginOpenProject(clsGuid.GetGuid(False), projectFile, Enumerations.QuaneVelEnumSaveMode.ID_SAVE_ASK, Nothing, Nothing)
						If Not res Is Nothing Then
							Dim frf As Boolean
							Try
								frf = SOLRIRELAction.EndOpenProject(res)
							Catch ex As Exception
								PWDebug.ShowException(ex, "OpenProject")
							End Try

							If frf AndAlso ProgramParameterReloadProjectLayout.Value Then
							End If
						End If
					End If
				End If

			End If

		End If

		' True suspends project-node tracking while the seamless setup and tool strip layout run;
		' the False further down removes empty pages and resyncs with the active page.
		LayoutIsLoading = True

		' In exclusive add-in mode the wizard runs here; on success InitializedFinished is called
		' and the flag cleared, so timStartup_Tick does not run the wizard a second time.
		If m_ExclusiveAddinMode Then
			If m_PreformInitializedFinished Then
				Dim wizard As clsStartupWizard = New clsStartupWizard(m_CmdLine)
				m_PreformInitializedFinished = wizard.ShowStartUpWizard(m_RecentFiles)
				If m_PreformInitializedFinished Then
					PWPO.InitializedFinished()
					m_PreformInitializedFinished = False
				End If
			End If
		End If


		If m_SeamlessMode Then
			Me.ControlBox = False
			Me.WindowState = FormWindowState.Normal
			Me.FormBorderStyle = FormBorderStyle.None

			' The screen index comes from the user setting SeamlessScreen; a non-numeric value or
			' one at or beyond the screen count stays -1, and any negative index uses the primary
			' screen.
			Dim nScrIdx As Integer = -1
			Dim sSeamlessScreenPosition As String = CStr(clsRegistry.GetRegValue(Registry.CurrentUser, PWPOUiKernel.SystemInformation.CurrentUserRegistryPath, "SETTINGS", "SeamlessScreen", "-1"))
			If sSeamlessScreenPosition <> "" Then
				Try
					nScrIdx = Convert.ToInt32(sSeamlessScreenPosition)
					If nScrIdx >= Screen.AllScreens.Length Then nScrIdx = -1
				Catch ex As Exception
				End Try
			End If

			' A non-empty SeamlessSize sets width and height from the text split at "x" and "+";
			' Val turns a non-numeric piece into 0. Without it the form fills the chosen screen's
			' working area.
			Dim sSeamlessSize As String = CStr(clsRegistry.GetRegValue(Registry.CurrentUser, PWPOUiKernel.SystemInformation.CurrentUserRegistryPath, "SETTINGS", "SeamlessSize", ""))
			If nScrIdx >= 0 Then
				Me.Left = Screen.AllScreens(nScrIdx).WorkingArea.Left
				Me.Top = Screen.AllScreens(nScrIdx).WorkingArea.Top
				If sSeamlessSize <> "" Then
					Me.Width = Val(clsStringUtil.NextString(sSeamlessSize, "x"))
					Me.Height = Val(clsStringUtil.NextString(sSeamlessSize, "+"))
				Else
					Me.Width = Screen.AllScreens(nScrIdx).WorkingArea.Width
					Me.Height = Screen.AllScreens(nScrIdx).WorkingArea.Height
				End If
			Else
				Me.Left = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Left
				Me.Top = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Top

				If sSeamlessSize <> "" Then
					Me.Width = Val(clsStringUtil.NextString(sSeamlessSize, "x"))
					Me.Height = Val(clsStringUtil.NextString(sSeamlessSize, "+"))
				Else
					Me.Width = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width
					Me.Height = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height
				End If
			End If

			' Attached only in seamless mode, where the form's bounds follow the screen layout.
			AddHandler Microsoft.Win32.SystemEvents.DisplaySettingsChanged, AddressOf SystemEvents_DisplaySettingsChanged

		End If

		' Under the list lock every registered strip is joined and, outside default view, the
		' saved strip layout applied; setting m_ToolbarInitialized last means strips created later
		' by AddSafeToolBar are joined by that call instead of here.
		SyncLock (m_ToolBarList)
			For Each deskvp As KeyValuePair(Of String, clsToolstripDescription) In m_ToolBarList
				Dim desk As clsToolstripDescription = deskvp.Value
				Me.AddToolStrip(desk.Strip)
			Next
			If Not DefaultViewFlag Then
				m_ToolStripsLayoutLoaded = clsProfile.LoadToolStripsLayout()
			End If


			m_ToolbarInitialized = True
		End SyncLock

		LayoutIsLoading = False
		' Clearing the flag makes a default view apply to this load only.
		DefaultViewFlag = False

		' The remaining startup steps run in timStartup_Tick, after the form has been shown.
		timStartup.Enabled = True


	End Sub

    ''' <summary>
    ''' PrepareTerminate runs first; Environment.Exit then ends the whole process with code 0,
    ''' whatever other windows or threads remain.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        MyBase.OnClosed(e)


        PrepareTerminate()
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Closing by system menu, WM_CLOSE or session end goes through HandleCloseApp; when it returns
    ''' False the message is swallowed and the window stays open. All other messages reach the base
    ''' class unchanged.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_NCLBUTTONDOWN As Integer = &HA1
        Const WM_SYSCOMMAND As Integer = &H112
        Const SC_CLOSE As Integer = &HF060
        Const WM_NCHITTEST As Integer = &H84
        Const WM_HELP As Integer = &H53
        Const WM_QUERYENDSESSION As Integer = &H11
        Const WM_CLOSE As Integer = &H10
        Const WM_POWERBROADCAST As Integer = &H218
        Const BROADCAST_QUERY_DENY As Integer = &H424D5144

        Select Case m.Msg
            ' While connected, every power broadcast is answered with BROADCAST_QUERY_DENY and not
            ' passed on, so suspend queries are refused.
            Case WM_POWERBROADCAST
                If m_Connected Then
                    m.Result = New IntPtr(BROADCAST_QUERY_DENY)
                    Exit Sub
                End If
                MyBase.WndProc(m)
                Exit Sub

            Case WM_SYSCOMMAND

                ' Only the close command is checked; other system commands such as minimize go
                ' straight to the base class.
                If m.WParam.ToInt32() = SC_CLOSE Then

                    If Me.HandleCloseApp Then MyBase.WndProc(m)
                    Exit Sub

                End If

                MyBase.WndProc(m)
                Exit Sub

            Case WM_QUERYENDSESSION

                If HandleCloseApp() Then
                    MyBase.WndProc(m)
                    Exit Sub
                End If
                ' Result 0 refuses the end of the session when HandleCloseApp declines.
                m.Result = New IntPtr(0)

                Exit Sub


            Case WM_CLOSE

                If HandleCloseApp() Then
                    MyBase.WndProc(m)
                    Exit Sub
                End If
                ' Without the base call the close message is dropped and the form stays open.
                Exit Sub


        End Select

        MyBase.WndProc(m)
        Exit Sub

    End Sub

    Private Sub timStartup_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timStartup.Tick

		' Disabled first so this tick runs only once.
		timStartup.Enabled = False

		' Under Mono a strip joined before the form is shown may keep its X window at x=0 while its
		' Bounds are right; once the form is shown its Bounds follow the window, and the saved
		' layout, applied once more here, moves it to its place.
		If m_ToolStripsLayoutLoaded Then clsProfile.LoadToolStripsLayout()

        ' The splash form is closed and released once the main form is visible.
        StartForm.Close()
        StartForm.Dispose()
        StartForm = Nothing

        ' The wizard runs only if OnLoad neither opened a project or template nor already ran it
        ' in exclusive add-in mode; InitializedFinished follows only when the wizard reports True.
        If m_PreformInitializedFinished Then
			Dim wizard As clsStartupWizard = New clsStartupWizard(m_CmdLine)
			m_PreformInitializedFinished = wizard.ShowStartUpWizard(m_RecentFiles)
		End If

		If m_PreformInitializedFinished Then
			PWPO.InitializedFinished()
		End If

	End Sub

    ''' <summary>
    ''' Toggles a standard window from its menu item: unchecked starts showing the window by class
    ''' id, checked unloads it by window id when it exists. The check mark changes at once, as both
    ''' calls only begin the operation.
    ''' </summary>
    Private Sub ShowStdWindow(ByVal menuitem As ToolStripMenuItem, ByVal clsid As String, ByVal wndid As String)

        With menuitem
            Dim newstate As Boolean = Not .Checked
            If newstate Then
                PWPOUiKernel.BeginShowWindow(clsGuid.GetGuid(False), Me, Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, clsid, Nothing, Nothing)
            Else
                Dim window As IQuaneVelWindow = PWPO.GetWindow(wndid)
                If Not window Is Nothing Then
                    window.BeginUnload(clsGuid.GetGuid(False), Nothing, Nothing)
                End If
            End If

            .Checked = newstate
        End With

    End Sub

	Private Sub SuspendTrackingProjectNode()
		m_TrackingProjNodeSuspended = True
	End Sub

	''' <summary>
	''' On resume the selection is resynced with the active tab page in tabbed mode, or with the
	''' active MDI child when it is a frmMDIChild.
	''' </summary>
	Private Sub ResumeTrackingProjectNode()
		m_TrackingProjNodeSuspended = False

		If MainForm.TabbedMDI Then

			If Not tabgrpMain.ActiveTabPage Is Nothing Then
				TrackProjectNode(tabgrpMain.ActiveTabPage)
			End If

		Else

			If Not MyBase.ActiveMdiChild Is Nothing AndAlso TypeOf (MyBase.ActiveMdiChild) Is frmMDIChild Then
				TrackProjectNode(CType(MyBase.ActiveMdiChild, frmMDIChild))
			End If

		End If
	End Sub

	''' <summary>
	''' Tracking happens only while not suspended and when the page hosts a frmPWStdForm whose
	''' Source is a project node; any other page leaves the selection as is.
	''' </summary>
	Friend Sub TrackProjectNode(ByVal tbPage As Crownwood.DotNetMagic.Controls.TabPage)
		If Not m_TrackingProjNodeSuspended Then
			If TypeOf (GetControlForTabPage(tbPage)) Is frmPWStdForm Then
				With CType(GetControlForTabPage(tbPage), frmPWStdForm)
					If TypeOf (.Source) Is IQuaneVelProjectNode Then
						SynchronizeSelectedNodes(CType(.Source, IQuaneVelProjectNode))
					End If
				End With
			End If
		End If
	End Sub

	''' <summary>
	''' Same rule as the tab-page overload, applied to the control hosted in an MDI child.
	''' </summary>
	Friend Sub TrackProjectNode(ByVal MDIChild As frmMDIChild)
		If Not m_TrackingProjNodeSuspended Then
			If TypeOf (MDIChild.GetControl) Is frmPWStdForm Then
				With CType(MDIChild.GetControl, frmPWStdForm)
					If TypeOf (.Source) Is IQuaneVelProjectNode Then
						SynchronizeSelectedNodes(CType(.Source, IQuaneVelProjectNode))
					End If
				End With
			End If
		End If
	End Sub

	''' <summary>
	''' Selects the project node, then the first plant node pointing to it, unless the selected
	''' plant node already does; with no matching plant node the plant selection stays unchanged.
	''' </summary>
	Private Sub SynchronizeSelectedNodes(ByVal projnode As IQuaneVelProjectNode)
		SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(False), projnode, Nothing, Nothing)

		If SOLRIREL.SelectedPlantNode Is Nothing OrElse SOLRIREL.SelectedPlantNode.ProjectNode IsNot projnode Then
			For Each pflantnode As IQuaneVelPlantNode In SOLRIREL.Plant.Collection
				If pflantnode.ProjectNode Is projnode Then
					SOLRIREL.BeginSetSelectedPlantNode(clsGuid.GetGuid(False), pflantnode, Nothing, Nothing)
					Exit Sub
				End If
			Next
		End If

	End Sub

	Friend Property LayoutIsLoading() As Boolean
		Get
			Return m_bLayoutIsLoading
		End Get
		Set(ByVal value As Boolean)
			' The setter has side effects: True suspends project-node tracking, False releases the
			' classic MDI profile, removes empty pages and contents and resumes tracking.
			m_bLayoutIsLoading = value

			If value Then
				SuspendTrackingProjectNode()
			Else
                ProfileCol.ReleaseClassicMDIProfile()
                RemoveEmptyTabPages()
                RemoveEmptyContents()
                ResumeTrackingProjectNode()
            End If
		End Set
	End Property

#End Region

#Region "Statusbar"

    ''' <summary>
    ''' Initial icons: connect state image 1, an empty changed state and an inactive error
    ''' indicator.
    ''' </summary>
    Public Sub SetupStatusbar()

        Me.stiConnectState.Image = Me.imgConnectState.Images(1)
        Me.stiChangedState.Image = Me.imgStatusbar.Images(CSTATUSICON_EMPTY)
        Me.stiError.Image = Me.imgStatusbar.Images(CSTATUSICON_ERROR_INACTIVE)

    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' The first registration of a name wins and later ones are ignored. DefText joins text and
    ''' tooltip with "|", e.g. "Open|Open project".
    ''' </summary>
    Private Sub AddButton(ByVal name As String, ByVal tb As ToolStripItem)

        SyncLock m_ToolbarItemList
            If Not m_ToolbarItemList.ContainsKey(name) Then
                Dim desc As TOOLBAR_DESC
                desc.Name = name
                desc.Menu = tb

                desc.DefText = tb.Text & "|" & tb.ToolTipText
                m_ToolbarItemList.Add(name, desc)
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Only add-in specific toolbars with a non-empty id are created; anything else returns
    ''' Nothing. CreateToolstrip yields Nothing for a name already registered, so a repeated call
    ''' returns Nothing and joins nothing. Before m_ToolbarInitialized is set the strip is only
    ''' registered, and OnLoad joins it.
    ''' </summary>
    Friend Function AddSafeToolBar(ByVal id As String, ByVal typ As Enumerations.QuaneVelEnumMenuTyp, ByVal typinfo As String) As ToolStrip

        AddSafeToolBar = Nothing

        If typ = JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC And id <> "" Then

            Dim uniquename As String = modToolStrip.BuildUniqueName(id, typ, typinfo)
            AddSafeToolBar = CreateToolstrip(uniquename, typinfo)
            Dim res As Boolean = False
            SyncLock m_ToolbarItemList
                res = m_ToolbarInitialized
            End SyncLock

            If res AndAlso Not AddSafeToolBar Is Nothing Then
                Me.AddToolStrip(AddSafeToolBar)
            End If

        End If

        Return AddSafeToolBar

    End Function


    ''' <summary>
    ''' Appends the strip to the right end of the top panel's first row. Example: strips at X=0
    ''' width 120 and X=123 width 80 give maxwidth 203, so the new strip is joined at (203, 0); with
    ''' no rows it goes to (0, 0).
    ''' </summary>
    Private Sub AddToolStrip(ByVal strip As ToolStrip)

        Dim maxwidth As Integer = 0
        If ToolStripPanelTop.Rows.Length > 0 Then
            For Each c As Control In ToolStripPanelTop.Rows(0).Controls
                Dim s As ToolStrip = CType(c, ToolStrip)
                Dim w As Integer = s.Location.X + s.Size.Width
                If maxwidth < w Then maxwidth = w
            Next
        End If

        strip.RenderMode = ToolStripPanelTop.RenderMode

        ToolStripPanelTop.Join(strip, maxwidth, 0)


    End Sub

    ''' <summary>
    ''' A strip is created and registered only for a new name, with lngname stored in its
    ''' description and deftext as its text; for a known name Nothing is returned. AddToolbar is
    ''' called in both cases.
    ''' </summary>
    Private Function CreateToolstrip(ByVal uniquename As String, ByVal lngname As String, Optional ByVal deftext As String = "") As ToolStrip
        Dim ts As ToolStrip = Nothing

        SyncLock m_ToolBarList

            If Not m_ToolBarList.ContainsKey(uniquename) Then
                ts = New ToolStrip
                ts.Name = uniquename
                ts.Text = deftext

                m_ToolBarList.Add(uniquename, New clsToolstripDescription(ts, lngname, uniquename, deftext))

            End If

            AddToolbar(uniquename, True)
        End SyncLock

        Return ts

    End Function

    ''' <summary>
    ''' Project, device and view toolbars share one fixed id and ignore id and typinfo; every other
    ''' type builds its name from all three.
    ''' </summary>
    Friend Function GetToolBar(ByVal id As String, ByVal typ As Enumerations.QuaneVelEnumMenuTyp, ByVal typinfo As String) As ToolStrip
        Dim uniquename As String

        Select Case typ
            Case Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_PROJECT, Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_DEVICE, Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_VIEW
                uniquename = modToolStrip.BuildUniqueName("{D68A3662-A219-4166-856C-E582C163819E}", typ, "")
            Case Else
                uniquename = modToolStrip.BuildUniqueName(id, typ, typinfo)
        End Select

        Return Me.GetToolBar(uniquename)

    End Function

    Private Function GetToolBar(ByVal uniqueName As String) As ToolStrip
        Dim strip As ToolStrip = Nothing

        SyncLock (m_ToolBarList)

            ' An unknown name returns Nothing.
            If m_ToolBarList.ContainsKey(uniqueName) Then
                strip = m_ToolBarList(uniqueName).Strip
            End If

        End SyncLock


        Return strip
    End Function

    Friend Function RemoveToolStrip(ByVal id As String, ByVal typ As Enumerations.QuaneVelEnumMenuTyp, ByVal typinfo As String) As Boolean
        Dim success As Boolean = False
        If typ = JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC And id <> "" Then
            success = RemoveToolStrip(modToolStrip.BuildUniqueName(id, typ, typinfo))
        End If
        Return success
    End Function


    ''' <summary>
    ''' The strip leaves the list and its parent under the lock and is disposed after it; an unknown
    ''' name returns False.
    ''' </summary>
    Private Function RemoveToolStrip(ByVal uniqueName As String) As Boolean
        Dim success As Boolean = False
        Dim desk As clsToolstripDescription = Nothing

        SyncLock (m_ToolBarList)

            If m_ToolBarList.ContainsKey(uniqueName) Then
                desk = m_ToolBarList(uniqueName)
                m_ToolBarList.Remove(uniqueName)
                If Not desk.Strip.Parent Is Nothing Then
                    desk.Strip.Parent.Controls.Remove(desk.Strip)
                End If

            End If
        End SyncLock

        If Not desk Is Nothing Then
            desk.Strip.Dispose()
            success = True
        End If

        Return success

    End Function

    ''' <summary>
    ''' The index in m_ToolstripPanelList becomes the alignment, so the list order must follow
    ''' TabAlignment: 0 Top, 1 Bottom, 2 Left, 3 Right. Rows are stored 1-based, and Position is the
    ''' left edge on horizontal panels and the top edge on vertical ones. Example: a strip in the
    ''' second row of panel 2 with Top 40 gives Left, Row 2, Position 40.
    ''' </summary>
    Friend Function GetToolStripsLayout() As List(Of clsProfileToolStrip)

        Dim list As List(Of clsProfileToolStrip) = New List(Of clsProfileToolStrip)


        For x As Integer = 0 To m_ToolstripPanelList.Count - 1
            Dim panel As ToolStripPanel = m_ToolstripPanelList(x)

            For y As Integer = 1 To panel.Rows.Length
                For Each c As Control In panel.Rows(y - 1).Controls

                    Dim strip As ToolStrip = CType(c, ToolStrip)
                    Dim ps As clsProfileToolStrip = New clsProfileToolStrip

                    Dim alignment As System.Windows.Forms.TabAlignment = x

                    Dim ts As clsProfileToolStrip = ps

                    ts.UniqueName = strip.Name
                    ts.Alignment = alignment
                    ts.Row = y

                    If alignment = System.Windows.Forms.TabAlignment.Top Or alignment = System.Windows.Forms.TabAlignment.Bottom Then
                        ts.Position = strip.Bounds.Left
                    Else
                        ts.Position = strip.Bounds.Top
                    End If

                    ts.Visibility = strip.Visible
                    ts = Nothing

                    list.Add(ps)

                Next
            Next

        Next

        Return list

    End Function

#End Region


    ''' <summary>
    ''' Called from OnLoad before m_ToolbarInitialized is set, so these toolbars are only registered
    ''' here and joined into the panel later in OnLoad.
    ''' </summary>
    Private Sub SetupToolbars()

        CreateProjectToolbar()
        CreateViewToolbar()
        CreateDeviceToolbar()
        UpdateAddinMenu(Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC)

    End Sub

#Region "Member variables"


#End Region

#Region "Member variables"

#End Region

#Region "Controls"
#End Region

End Class
End Namespace
