' The form reacts to project, plant, window-loaded and program-parameter events, which may be
' raised off the UI thread, by moving the work onto the UI thread with BeginInvoke and then
' refreshing menus, toolbars, the status bar icon and the file name. Most handlers first check
' that the form is neither disposing nor disposed, and every handler wraps its body in
' TraceIn/TraceOut and reports exceptions through PWDebug.ShowException instead of letting them
' escape. Two marshaling patterns are used: a private Do… method paired with its own delegate
' type, or a handler that re-queues itself when InvokeRequired is True. Window_Loaded starts a
' diagnosis scan of the connected device nodes, and the IQuaneVelWindow members are mostly empty
' stubs plus fixed descriptor values.
Imports System.Runtime.CompilerServices
Imports JALREFEN
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil
Imports PWUtil5

Namespace QuaneVel
Partial Friend Class frmMain
	Inherits PWUtil5.frmBaseForm
	Implements JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Interfaces.IQuaneVelWindow, PWUtil5.IPWLanguage


#Region "Private Instance Fields"
	'Diagnosis

	'Collection der Statusinfo, Zwischenzeigen und Abbruch.
#End Region

#Region "Private Const Fields"
#End Region


#Region "QuaneVelEventHandler"
#Region "Project Event"
	''' <summary>
	''' The signature matches DoOnConnectDisconnectNode, so BeginInvoke can pass the node as the
	''' single element of its argument array.
	''' </summary>
	Private Delegate Sub DoOnConnectDisconnectNodeDelegate(ByVal node As IQuaneVelProjectNode)
	''' <summary>
	''' Runs on the UI thread once Project_ConnectDisconnectNode has queued it. The disposal check
	''' is repeated because the form may close between queuing and execution.
	''' </summary>
	Private Sub DoOnConnectDisconnectNode(ByVal node As IQuaneVelProjectNode)
		Try
			PWDebug.TraceIn()
			If Disposing = False And IsDisposed = False Then
				'Main-Device-Menue-Item update
				UpdateMainDeviceMenu()
				'add the toolbar updates
				UpdateDeviceToolbar(node)
				'Geraete-Menue-Item update
				UpdateGetDeviceStatesCompleteProjectMenu()
			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	''' Enables the item only while at least one node is connected, so disconnecting the last node
	''' greys it out. DoOnConnectDisconnectNode calls this after each connect or disconnect.
	''' </summary>
	Private Sub UpdateGetDeviceStatesCompleteProjectMenu()
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then
				mnGetDeviceStatesCompleteProject.Enabled = Me.IsAtLeastOneNodeConnected
			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	Private Delegate Sub DoOnProjectNameChangedDelegate()
	''' <summary>
	''' Queued by Project_NameChanged. It reads the current state through SetFilename rather than
	''' taking it from the event arguments.
	''' </summary>
	Private Sub DoOnProjectNameChanged()
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then
				SetFilename()
			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	Private Delegate Sub DoOnAddProjectNodeDelegate()
	''' <summary>
	''' Queued by Project_AddProjectNode. The added node is not passed in; the project menu is
	''' rebuilt with the arguments False and an empty string.
	''' </summary>
	Private Sub DoOnAddProjectNode()
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then
				UpdateProjectMenu(False, "")
			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	''' Implementiert den Event ProjectNameChanged 
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">A <see cref="Jalrefen.EventArgs.QuaneVelEventBaseArgs"/> that contains the event data.</param>
	Public Sub Project_NameChanged(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventBaseArgs)
		Try
			PWDebug.TraceIn()
			' BeginInvoke returns at once, so the thread that raised the event does not wait for
			' the UI. The event arguments are dropped.
			If Me.Disposing = False And Me.IsDisposed = False Then Me.BeginInvoke(New DoOnProjectNameChangedDelegate(AddressOf DoOnProjectNameChanged))
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	'''It encapsulates the method that has no return type and accepts an ProjectNodes parameter
	''' for one event handler.
	''' </summary>
	Private Delegate Sub DoOnRemoveProjectNodeDelegate(ByVal sender As String)

	''' <summary>
	''' Represents the method that called From the Addeding a ProjectNode 
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">A <see cref="Jalrefen.EventArgs.QuaneVelEventActionProjectNodeArgs"/> that contains the event data.</param>
	Public Sub Project_AddProjectNode(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs)
		Try
			PWDebug.TraceIn()
			' Only the notification is forwarded; the node carried in e is ignored here.
			If Me.Disposing = False And Me.IsDisposed = False Then Me.BeginInvoke(New DoOnAddProjectNodeDelegate(AddressOf DoOnAddProjectNode))
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	''' When InvokeRequired is True, the handler queues itself with the same sender and e. On that
	''' second pass it runs on the UI thread, where InvokeRequired is False, and it updates the
	''' icon.
	''' </summary>
	Public Sub Project_Changed(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then

				If Me.InvokeRequired Then
					Me.BeginInvoke(New EventHandler(Of QuaneVelEventBaseArgs)(AddressOf Project_Changed), New Object() {sender, e})
				Else
					' The icon reflects the combined flags. For example, if the project is saved
					' but the plant still has changes, the changed icon stays.
					If SOLRIREL.Project.Changed Or SOLRIREL.Plant.Changed Then
						stiChangedState.Image = imgStatusbar.Images(CSTATUSICON_CHANGED)
					Else
						stiChangedState.Image = imgStatusbar.Images(CSTATUSICON_EMPTY)
					End If
				End If

			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	''' <summary>
	''' e.ProjectNode is read on the raising thread when the call is queued. The node object itself
	''' is handed to the UI-thread method.
	''' </summary>
	Public Sub Project_ConnectDisconnectNode(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs)
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then Me.BeginInvoke(New DoOnConnectDisconnectNodeDelegate(AddressOf DoOnConnectDisconnectNode), New Object() {e.ProjectNode})
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub


	''' <summary>
	''' It represents the method that called From the raises the Event on Removing a ProjectNode 
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">A <see cref="Jalrefen.EventArgs.QuaneVelEventActionProjectNodeArgs"/> that contains the event data.</param>
	Public Sub Project_RemoveProjectNode(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs)
		Try
			PWDebug.TraceIn()
			' Only the node's Id string is queued, which matches the String parameter of
			' DoOnRemoveProjectNodeDelegate.
			If Me.Disposing = False And Me.IsDisposed = False Then Me.BeginInvoke(New DoOnRemoveProjectNodeDelegate(AddressOf DoOnRemoveProjectNode), New Object() {e.ProjectNode.Id})
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub
#End Region

#Region "Plant Events"
	''' <summary>
	''' This mirrors Project_Changed, so whichever model raises the change, the icon shows the
	''' combined project-or-plant state.
	''' </summary>
	Public Sub Plant_Changed(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
		Try
			PWDebug.TraceIn()
			If Me.Disposing = False And Me.IsDisposed = False Then

				If Me.InvokeRequired Then
					Me.BeginInvoke(New EventHandler(Of QuaneVelEventBaseArgs)(AddressOf Plant_Changed), New Object() {sender, e})
				Else
					If SOLRIREL.Project.Changed Or SOLRIREL.Plant.Changed Then
						stiChangedState.Image = imgStatusbar.Images(CSTATUSICON_CHANGED)
					Else
						stiChangedState.Image = imgStatusbar.Images(CSTATUSICON_EMPTY)
					End If
				End If
			End If
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

#End Region

#Region "Window Event"


	''' <summary>
	''' It represents the method that called when a Window basically displays 
	''' the contents either for the first time  or first time after the reset
	''' </summary>
	''' <param name="sender">The source of the event.</param>
	''' <param name="e">A <see cref="Jalrefen.EventArgs.QuaneVelEventBaseArgs"/> that contains the event data.</param>
	Public Sub Window_Loaded(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
		Try
			PWDebug.TraceIn()
			' Unlike the other handlers, this one does not check for disposal before marshaling
			' itself onto the UI thread.
			If InvokeRequired Then
				Call BeginInvoke(New EventHandler(Of QuaneVelEventBaseArgs)(AddressOf Window_Loaded), New Object() {sender, e})
			Else
				'Only Show Diagnosis Scan if Progres Window is Visible
				If CBool(ProgramParameterShowProgressWindow.Value) Then
					' Either a visible progress control is created, or a 0 placeholder is stored
					' under the same id in m_ProgressCol. Cleanup below removes whichever of the
					' two exists.
					m_DiagnosisScanProgressCtrl = IntCreateProgress(ID_DIAGNOSISSCAN_PROGRESS, m_DiagnosisScanActiveStr)
				Else
					m_ProgressCol.Add(0, ID_DIAGNOSISSCAN_PROGRESS)
				End If

				'The state will be updated as soon as possible, so there is no possibility of inconsistant data
				m_DiagnosisProjectNodesToScan = GetConnectedDeviceNodes(SOLRIREL.Project.Collection)

				' The handlers are attached before the scan is started, so no update raised during
				' BeginDiagnosisUpdate is missed.
				With CType(SOLRIREL, IQuaneVelDiagnosis)
					AddHandler .ProjectNodeDiagnosisUpdateEvent, AddressOf Diagnosis_ProjectNodeDiagnosisUpdateEvent
					AddHandler .DiagnosisUpdateEvent, AddressOf Diagnosis_DiagnosisUpdateEvent

					' The scan gets a fresh GUID and a read-only view of the node list. A result
					' of Nothing means no scan is running, so everything set up above is undone.
					If SOLRIREL.Diagnosis.BeginDiagnosisUpdate(clsGuid.GetGuid(), m_DiagnosisProjectNodesToScan.AsReadOnly, False, 0, Nothing, Nothing) Is Nothing Then
						If m_DiagnosisScanProgressCtrl IsNot Nothing Then
							Call RemoveProgress(m_DiagnosisScanProgressCtrl.ProgressId, m_DiagnosisScanProgressCtrl)
							m_DiagnosisScanProgressCtrl = Nothing
						Else
							Call m_ProgressCol.Remove(ID_DIAGNOSISSCAN_PROGRESS)
						End If
						' The unload request goes to m_DiagnosisScanProgressFrm in both progress
						' branches, after the progress entry has been removed.
						CType(m_DiagnosisScanProgressFrm, IQuaneVelWindow).BeginUnload(clsGuid.GetGuid(), Nothing, Nothing)

						RemoveHandler .ProjectNodeDiagnosisUpdateEvent, AddressOf Diagnosis_ProjectNodeDiagnosisUpdateEvent
						RemoveHandler .DiagnosisUpdateEvent, AddressOf Diagnosis_DiagnosisUpdateEvent
					End If
				End With
			End If

			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

#End Region


	Private Delegate Sub DoOnSetParameterDelegate()
	''' <summary>
	''' Applies the program parameters to the menubar, status bar, MDI mode and toolbars. Each is
	''' touched only when it differs from its parameter, which avoids redundant layout work.
	''' </summary>
	Private Sub DoOnSetParameter()
		Try
			PWDebug.TraceIn()

			'Menübar sichtbar?
			If stripMenu.Visible <> ProgramParameterShowMenubar.Value Then stripMenu.Visible = CBool(ProgramParameterShowMenubar.Value)
			'Statusbar sichtbar?
			If stripStatus.Visible <> ProgramParameterShowStatusbar.Value Then
				' The menu check mark is kept in step with the status bar visibility it toggles.
				mnStatusBar.Checked = CBool(ProgramParameterShowStatusbar.Value)
				stripStatus.Visible = CBool(ProgramParameterShowStatusbar.Value) 'Status-Stripbar Sichtbar/Unsichtbar setzen.
			End If

			' Classic view on means tabbed MDI off, so the comparison is against the negated
			' parameter. For example, if TabbedMDI is True and ClassicView is True, then True <>
			' False, and SetClassicView(True) switches the mode.
			If TabbedMDI <> Not ProgramParameterClassicView.Value Then SetClassicView(CBool(ProgramParameterClassicView.Value))

			' Toolbars
			For Each kvp As KeyValuePair(Of String, clsProgramParameter) In ProgramParameterToolbarList
				' Each entry is cast to clsProgramParameterToolbar. An entry of another type
				' throws, the Catch reports it, and the loop stops there.
				Dim param As clsProgramParameterToolbar = CType(kvp.Value, clsProgramParameterToolbar)
				Dim tbrStrip As ToolStrip = GetToolBar(param.ToolbarName) ' ToolStrip

				' A name for which GetToolBar returns Nothing is skipped, so unknown toolbar
				' parameters are harmless.
				If (tbrStrip IsNot Nothing) AndAlso (tbrStrip.Visible <> param.Value) Then
					tbrStrip.Visible = CBool(param.Value)
				End If
			Next


			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub

	Public Sub Parameter_Set(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionProgramParameterArgs)
		Try
			PWDebug.TraceIn()
			' This queues the work without checking for disposal. The parameter details in e are
			' not used; DoOnSetParameter re-reads every parameter.
			Me.BeginInvoke(New DoOnSetParameterDelegate(AddressOf DoOnSetParameter))
			PWDebug.TraceOut()
		Catch ex As Exception
			Call PWDebug.ShowException(ex)
		End Try
	End Sub
#End Region


#Region "IQuaneVelWindow"
	''' <summary>
	''' The asynchronous window operations return Nothing, so callers get no IAsyncResult to wait
	''' on.
	''' </summary>
	Public Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginProgress
		Return Nothing
	End Function
	Public Function BeginSetCaption(ByVal invokeid As String, ByVal caption As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginSetCaption
		Return Nothing
	End Function
	Public Function BeginShow(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginShow
		Return Nothing
	End Function
	Public Function BeginUnload(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginUnload
		Return Nothing
	End Function


	''' <summary>
	''' These events satisfy IQuaneVelWindow; none of them is raised in this class part.
	''' </summary>
	Public Event LoadedEvent As EventHandler(Of QuaneVelEventBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.LoadedEvent
	Public Event SetCaptionEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.SetCaptionEvent
	Public Event ShowEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.ShowEvent
	Public Event UnloadEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadEvent
	Public Event UnloadValidEvent As EventHandler(Of QuaneVelEventCancelBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadValidEvent


#Region "Window-Description"
	Public ReadOnly Property Caption() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.Caption
		Get
			' The interface caption is simply the form's current Text.
			Return MyBase.Text
		End Get
	End Property

	Public ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp Implements JALREFEN.Interfaces.IQuaneVelWindow.WindowTyp
		Get
			Return Enumerations.QuaneVelEnumWindowTyp.ID_WINDOW_MDI 'Window
		End Get
	End Property

#End Region


	Public Sub EndProgress(ByVal asyncResult As System.IAsyncResult) Implements JALREFEN.Interfaces.IQuaneVelWindow.EndProgress
	End Sub
	''' <summary>
	''' With no Return statement, the End… functions yield False, the default Boolean.
	''' </summary>
	Public Function EndSetCaption(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndSetCaption
	End Function
	Public Function EndShow(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndShow
	End Function
	Public Function EndUnload(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndUnload
	End Function

#End Region


	Public ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor Implements JALREFEN.Interfaces.IQuaneVelWindow.Source
		Get
			' The window reports PWPOUiKernel as its descriptor source.
			Return PWPOUiKernel
		End Get
	End Property

	Public ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTyp
		Get
			Return Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW
		End Get
	End Property

	Public ReadOnly Property UiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTypInfo
		Get
			' No additional type information is supplied for this window.
			Return ""
		End Get
	End Property


	''' <summary>
	''' It registers the event LocationChangedEvent to get the window position.
	''' </summary>  
	''' <param name="e">Event data</param>
	Protected Overrides Sub OnLocationChanged(ByVal e As System.EventArgs)
		Call MyBase.OnLocationChanged(e)
		' The restore position is recorded only in Normal state, so maximized or minimized bounds
		' never overwrite it.
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then m_RestoreScreenPosition = modWindow.GetScreenPosition(Me)
	End Sub


	Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
		Call MyBase.OnResize(e)
		If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then m_RestoreScreenPosition = modWindow.GetScreenPosition(Me)
		' Progress bars are repositioned after every resize so they follow the new client size.
		Call CalculateProgressBarPosition()
	End Sub

	Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
		Call MyBase.OnKeyDown(e)
		' F1 opens the help contents unless base processing already handled the key. Setting
		' Handled stops further processing of the same key.
		If Not e.Handled AndAlso e.KeyCode = Keys.F1 Then
			mnContents_Click(Me, e)
			e.Handled = True
		End If
	End Sub

End Class

End Namespace
