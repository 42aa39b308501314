' Manages the main form's child windows: it creates UI windows by type, hosts forms as classic MDI
' children or as pages in the tabbed group container, and activates and removes them. It also
' handles the bottom progress control, the file name shown in the status strip and caption, and
' the shutdown sequence. Each public Add, Activate and Remove entry point checks whether it runs
' on m_Thread and then either calls its Int counterpart directly or marshals the call: Add uses
' synchronous Invoke and copies the ByRef size back, while Activate and Remove use BeginInvoke and
' do not wait. HandleCloseApp guards against re-entry with m_CloseHandled under SyncLock Me. It
' saves layouts, asks to close the project, closes windows, unloads addins and then exits. A
' TabControl's Tag remembers which tab was selected, so RemoveEmptyTabPages can select it again.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Threading
Imports System.Threading.Thread
Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports JALREFEN.DataTypes
Imports JALREFEN.BaseAddinInterfaces
Imports PWUtil5
Imports PWUtil5.AsyncActionHelper
Imports PWUtil5.clsGuid
Imports PWUtil5.clsRegistry
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.Remoting
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports System.Runtime.InteropServices
Imports QuaneVel.BrandingHelper.Abstraction
Imports QuaneVel.BrandingHelper.Implementierung
Imports QuaneVel.BrandingHelper.Interfaces
Imports QuaneVel.Print

Namespace QuaneVel
Partial Class frmMain
    Inherits frmBaseForm
    Implements PWUtil5.IPWLanguage
    Implements IQuaneVelDescriptor
    Implements IQuaneVelWindow

#Region "Parts"

#Region "Log, Progress, Freeze, Disabled"

#Region "Log"
#End Region

#End Region

#Region "Erros"
#End Region

#Region "Member"

#End Region

#End Region

#Region "Menu"


#End Region

#Region "MDI Childs"
    ''' <summary>
    ''' Returns True when every qualifying window has unloaded, or when there is none. Only
    ''' frmPWStdForm windows flagged as ChildWindow qualify; other window types are skipped. The
    ''' first UnloadWindow that returns False ends the loop with False, and any windows not reached
    ''' yet stay open.
    ''' </summary>
    Private Function CloseAllWindows(Optional ByVal bCloseDockingWindows As Boolean = True) As Boolean
        Dim ctrl As frmPWStdForm

        CloseAllWindows = True
        For Each wnd As IQuaneVelWindow In PWPO.WindowCollection
            If TypeOf (wnd) Is frmPWStdForm Then
                ctrl = CType(wnd, frmPWStdForm)
                ' A non-docking child window always qualifies. A docking one qualifies only when
                ' bCloseDockingWindows is True, which is the default.
                If ctrl.ChildWindow And If(ctrl.IsDocking, bCloseDockingWindows, True) Then
                    If UnloadWindow(wnd) = False Then
                        Return False
                    End If
                End If
            End If
        Next
    End Function
#End Region

#Region "handle the UI"

#Region "create and close"
    ''' <summary>
    ''' For PW_FRM_PWPOWINDOW the typinfo string picks one of two fixed form classes, and result is
    ''' completed here with wndid on success. Every other type gets a frmUiWindow that wraps ctrl
    ''' and is handed result. Exceptions are reported through PWDebug.ShowException, and the method
    ''' then returns whatever NewWnd holds at that point, possibly Nothing.
    ''' </summary>
    Private Function CreateWindow(ByVal result As PWUtil5.AsyncResult(Of String), ByVal invokeid As String, ByVal wndid As String, ByVal src As IQuaneVelDescriptor, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, ByVal ctrl As IQuaneVelControl) As IQuaneVelWindow
        Dim NewWnd As IQuaneVelWindow = Nothing

        Try
            PWDebug.TraceIn()

            Select Case typ



                Case QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW
                    ' typinfo is compared against the two type-info strings; any other value
                    ' leaves NewWnd as Nothing, so result is completed with an empty string.
                    Select Case typinfo
                        Case "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
                            NewWnd = New frmProject(wndid, src, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, typinfo)
                        Case "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
                            NewWnd = New frmDeviceCatalogue(wndid, src, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, typinfo)
                    End Select
                    If result IsNot Nothing Then
                        result.SetAsCompleted(IIf(NewWnd Is Nothing, "", wndid), False)
                    End If


                Case Else
                    Dim nw As New frmUiWindow(wndid, invokeid, True, src, typ, typinfo, Nothing, ctrl, False, result)
                    NewWnd = nw

                    ' When InitializePWControl fails, the half-built window is disposed and
                    ' Nothing is returned, so callers must check for Nothing.
                    If nw.InitializePWControl = False Then
                        nw.Dispose()
                        NewWnd = Nothing

                        If result IsNot Nothing Then
                            ' An InvalidOperationException from SetAsCompleted is swallowed, so a
                            ' result already completed elsewhere does not interrupt this cleanup
                            ' (the window received result in its constructor).
                            Try
                                result.SetAsCompleted("", False)
                            Catch ex As InvalidOperationException
                            End Try
                        End If
                    End If

            End Select


            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

        Return NewWnd
    End Function

    ''' <summary>
    ''' Always returns an empty string. Its only effect is to retract any auto-hide docking windows
    ''' that are currently slid out, and it runs before an MDI child or tab page is activated.
    ''' </summary>
    Private Function DeactivateActiveWindow() As String
        DeactivateActiveWindow = ""
        Try
            PWDebug.TraceIn()

            m_DockingManager.RemoveShowingAutoHideWindows()

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function
#End Region

#End Region

#Region "Progress"
    ''' <summary>
    ''' The new control is docked at the bottom and placed in Controls at the child index
    ''' ToolStripPanelRight had before the Add. Docking layout follows child order, so this index
    ''' decides where the bar sits relative to that tool strip panel.
    ''' </summary>
    Private Function IntCreateProgress(id As String, title As String) As ctrlProgress
        Dim ctrl As ctrlProgress = Nothing

        ctrl = New ctrlProgress(id)
        ctrl.Dock = DockStyle.Bottom
        ctrl.Caption = title

        Dim newindex As Integer

        ' The index is read before Add, because Add appends the new control at the end of the
        ' collection.
        newindex = Controls.GetChildIndex(ToolStripPanelRight)
        Controls.Add(ctrl)
        Controls.SetChildIndex(ctrl, newindex)

        Return ctrl
    End Function

    ''' <summary>
    ''' Removes the entry for id from m_ProgressCol. When that collection becomes empty, the
    ''' status-strip progress area is hidden. The bottom control is detached from the form before it
    ''' is disposed, and a Nothing ctrl is allowed.
    ''' </summary>
    Private Sub IntRemoveProgress(id As String, ctrl As ctrlProgress)
        m_ProgressCol.Remove(id)

        If m_ProgressCol.Count = 0 Then
            stiProgressArea.Visible = False
            prgProgress.Visible = False
        Else
            'show progress for oldest operation
            IntUpdateProgress(0)
        End If
        If ctrl IsNot Nothing Then
            Controls.Remove(ctrl)
            ctrl.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while stripStatus is hidden. A positive value shows the area, positions the bar
    ''' before making it visible and sets Value; zero or a negative value hides the bar if it is
    ''' shown. CInt rounds to nearest even, so 42.6 gives 43 and 42.5 gives 42. Refresh repaints at
    ''' once instead of waiting for the message loop.
    ''' </summary>
    Private Sub IntUpdateProgress(curvalue As Single)
        If stripStatus.Visible Then
            With prgProgress
                If curvalue > 0 Then
                    If Not .Visible Then
                        stiProgressArea.Visible = True
                        CalculateProgressBarPosition()
                        .Visible = True
                    End If
                    .Value = CInt(curvalue)
                    .Refresh()
                ElseIf .Visible Then
                    stiProgressArea.Visible = False
                    .Visible = False
                End If
            End With
        End If
    End Sub
#End Region

#Region "Errors"

#Region "Status icon/text"
    ''' <summary>
    ''' Only stores the text in m_ErrorTooltipStr: the error count, a space, then m_ErrorStr. With 3
    ''' entries the text is "3 " followed by m_ErrorStr.
    ''' </summary>
    Private Sub SetErrorTooltip()
        m_ErrorTooltipStr = modGlobalVariables.SOLRIRELError.Collection.Count.ToString + " " + m_ErrorStr
    End Sub
#End Region

#End Region

#Region "Application handling (Load, Exit)"

#Region "Set Filetitle and register in RecentFiles"
    ''' <summary>
    ''' For an unnamed project, the status item shows m_NonameFileStr and the caption has no file
    ''' part. Otherwise the path is stripped and the name is shortened around its middle until it
    ''' fits stiFile's width minus a 6-pixel margin.
    ''' </summary>
    Private Sub SetFilename()
        Dim strTitle As String
        Dim strFilename As String
        Dim strTempTitle As String
        Dim sizText As SizeF
        Dim gr As Graphics

        If modGlobalVariables.SOLRIREL.Project.Name = "" Then
            strFilename = m_NonameFileStr
            strTitle = ""
        Else
            gr = CreateGraphics()
            m_LastKnownFilename = modGlobalVariables.SOLRIREL.Project.Name
            strFilename = clsFile.StripPath(m_LastKnownFilename)
            strTempTitle = strFilename
            ' Names of 8 characters or fewer are never measured or cut. If a name shrinks to 8
            ' characters or fewer without fitting, it is shown as it stands, with no " ... "
            ' marker.
            Do While strTempTitle.Length > 8
                ' The first pass measures the full name. Later passes also measure " ... ",
                ' because that marker is inserted once a cut name fits.
                If strTempTitle.Length = strFilename.Length Then
                    sizText = gr.MeasureString(strTempTitle, Font)
                Else
                    sizText = gr.MeasureString(strTempTitle & " ... ", Font)
                End If
                If sizText.Width <= stiFile.Width - 6 Then
                    ' Example: a 20-character name that is too wide is first cut to 17 characters.
                    ' If it fits then, 17 / 2 = 8.5 converts to 8, giving 8 characters, " ... ",
                    ' and the remaining 9 characters.
                    If strTempTitle.Length > 8 And strTempTitle.Length < strFilename.Length Then
                        strTempTitle = strTempTitle.Substring(0, strTempTitle.Length / 2) & " ... " & strTempTitle.Substring((strTempTitle.Length / 2))
                    End If
                    Exit Do
                Else
                    ' Removes characters around the middle. For a length of 20 this keeps
                    ' Substring(0, 9) and Substring(12), which drops indices 9 to 11 and leaves 17
                    ' characters.
                    strTempTitle = _
                     strTempTitle.Substring(0, (strTempTitle.Length / 2) - 1) + _
                    strTempTitle.Substring((strTempTitle.Length / 2) + 2)
                End If
            Loop
            gr.Dispose()
            gr = Nothing
            strTitle = strFilename
            strFilename = strTempTitle
        End If
        ' Ampersands are doubled so the tool strip item shows them literally instead of treating
        ' them as mnemonic prefixes.
        stiFile.Text = Replace(strFilename, "&", "&&")
        ' The tooltip always carries the full, unshortened project name, even when the status text
        ' is cut.
        stiFile.ToolTipText = modGlobalVariables.SOLRIREL.Project.Name
        ' For example, "project1 - QuaneVel" is shown, or just "QuaneVel" for an unnamed project,
        ' whose status text is m_NonameFileStr.
        Text = strTitle + IIf(strTitle <> "", " - ", "") & "QuaneVel"

        ' This also runs for an unnamed project, in which case the name passed is empty.
        AddToRecentFiles(modGlobalVariables.SOLRIREL.Project.Name)
    End Sub
#End Region

#Region "CurrentWindow, ShowError, ShowDisabledReason"

    ''' <summary>
    ''' If the addin stored in m_ErrorMonitorAddinId is loaded, its window is requested under a
    ''' fresh GUID using the configured UI type and type info. Otherwise an information message is
    ''' shown instead.
    ''' </summary>
    Private Sub ShowErrorLogWindow()
        Dim ao As IQuaneVelAddinKernel

        ao = modGlobalVariables.PWPO.GetAddin(m_ErrorMonitorAddinId)
        If ao IsNot Nothing Then
            modGlobalVariables.PWPOUiKernel.BeginShowWindow(PWUtil5.clsGuid.GetGuid, ao, m_ErrorMonitorAddinUiTyp, m_ErrorMonitorAddinUiTypInfo, Nothing, Nothing)
        Else
            'hier meldung ausgeben (welches Addin)

            ShowMessage(MSG_ERRORTRACE_ADDIN_NOT_FOUND, QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
        End If
        ' Acknowledgement is requested in both cases, even when the error monitor window could not
        ' be shown. No callback is passed, so this call does not wait for the result.
        modGlobalVariables.SOLRIRELError.BeginAcknowledge(clsGuid.GetGuid, Nothing, Nothing)
    End Sub
#End Region

#End Region

#Region "Handle execution of commands"
    ''' <summary>
    ''' Returns True when a close is already under way or when this call finishes closing. It
    ''' returns False when PrepareUnload refuses, or when saving, closing windows or creating the
    ''' new project fails. The lock covers only the m_CloseHandled check-and-set; the rest of the
    ''' work runs outside it.
    ''' </summary>
    Private Function HandleCloseApp() As Boolean
        HandleCloseApp = False
        Dim ihandled As Boolean = False

        SyncLock Me
            ' A repeated call during an ongoing close returns True at once, which keeps the
            ' shutdown from running twice.
            If m_CloseHandled Then
                Return True
            End If
            If PWPO.PrepareUnload Then
                m_CloseHandled = True
            Else
                ihandled = True
            End If
        End SyncLock
        If Not ihandled Then
            Dim idx As Long
            Dim name As String = ""
            Dim catalogueisvisible As Boolean = False
            Dim projectiswindowdockingisopen As Boolean = False
            Dim HKLM_path As String

            HKLM_path = modGlobalVariables.QuaneVelSystemInformation.LocalMachineRegistryPath
            ' In sandbox mode none of the window, tool strip, layout, docking or recent-file state
            ' is persisted.
            If SandboxMode = False Then
                'save the location of the main window
                WindowSaveScreenPosition(Me, m_RestoreScreenPosition)

                'save status of toolstrips
                clsProfile.SaveToolStripsLayout()

                'Einstellunegn für die Windowanordnung speichern

                If m_ExclusiveAddinMode = False Then
                    ' Only the layout of the current MDI mode is saved; the other mode's layout is
                    ' deleted, so the profile holds just one of them.
                    If TabbedMDI Then
                        clsProfile.DeleteClassicMDILayout()
                        clsProfile.SaveTabbedLayout()
                    Else
                        clsProfile.DeleteTabbedLayout()
                        clsProfile.SaveClassicMDILayout()
                    End If

                    clsProfile.SaveDockingLayout()
                End If
            End If


            ' The name is captured before NewProject replaces the project. m_LastKnownFilename is
            ' cleared first, so any value found there afterwards was written during NewProject
            ' (SetFilename writes it for a named project). That value then supplies a name for a
            ' project that had none.
            name = SOLRIREL.Project.Name
            m_LastKnownFilename = ""
            ' A False result here skips all later steps, and m_CloseHandled is reset at the end so
            ' that closing can be tried again.
            HandleCloseApp = PWPO.Action.NewProject(clsGuid.GetGuid, "", QuaneVelEnumSaveMode.ID_SAVE_ASK)
            If HandleCloseApp AndAlso name = "" Then
                name = m_LastKnownFilename
            End If

            If HandleCloseApp Then
                ' The window list is read before CloseAllWindows runs, so the visibility flags
                ' reflect what was open at shutdown.
                Dim wndcol As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection

                Call SaveOptions(name)

                ' These are the same two type-info strings CreateWindow uses for
                ' frmDeviceCatalogue and frmProject. Their presence is saved as "1" or "0".
                For Each wnd As IQuaneVelWindow In wndcol
                    Select Case wnd.UiTypInfo
                        Case "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
                            catalogueisvisible = True
                        Case "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
                            projectiswindowdockingisopen = True
                    End Select
                Next

                'Save settings of dockingwindow and deviceCatalog
                If m_ExclusiveAddinMode = False And SandboxMode = False Then
                    SaveSettingExt(HKLM_path, "Settings", "frmDeviceCatalogue", IIf(catalogueisvisible, "1", "0"))
                    SaveSettingExt(HKLM_path, "Settings", "frmProjectWindow", IIf(projectiswindowdockingisopen, "1", "0"))
                End If

                ' Windows are closed only after their visibility has been recorded. A window that
                ' refuses to unload stops the shutdown.
                HandleCloseApp = CloseAllWindows()
            End If

            If HandleCloseApp Then
                'First save Addin settings
                idx = ADDINCol.Count - 1
                Do While idx >= 0
                    ADDINCol(idx).UnloadAddin(True)
                    idx -= 1
                Loop

                If m_FileLog IsNot Nothing Then
                    m_FileLog.Dispose()
                    m_FileLog = Nothing
                End If

                If m_InstanceCommunicationWindow IsNot Nothing Then
                    m_InstanceCommunicationWindow.Close()
                    m_InstanceCommunicationWindow = Nothing
                End If

                ' Writes FILE1 to FILE5 from m_RecentFiles(1) to m_RecentFiles(5), stopping at the
                ' first empty entry; index 0 is never read. Str(2) gives " 2", and Trim turns the
                ' key into "FILE2".
                If SandboxMode = False Then
                    idx = 1
                    Do
                        If m_RecentFiles(idx) = "" Then
                            Exit Do
                        Else
                            SaveSettingExt(HKLM_path, "PREVIOUSFILES", "FILE" & Trim(Str(idx)), m_RecentFiles(idx))
                            idx += 1
                        End If
                    Loop Until idx > 5
                End If

                HandleCloseApp = True
            End If

            If HandleCloseApp Then
                Application.Exit()
            Else
                SyncLock Me
                    ' Clearing the flag after a cancelled or failed close lets a later call run
                    ' the whole sequence again.
                    m_CloseHandled = False
                End SyncLock
            End If
        End If
    End Function

#End Region

#Region "Implementing MDI Childs"

    Friend ReadOnly Property ClassicMDIContainer() As System.Windows.Forms.MdiClient
        Get
            Return m_MdiClient
        End Get
    End Property

    ''' <summary>
    ''' The delegate signature matches IntAddMDIChild, including the ByRef size, so the call can be
    ''' marshalled with Invoke.
    ''' </summary>
    Delegate Function AddMDIChildDelegate(ByVal frm As frmPWStdForm, ByVal UniqueName As String, ByVal title As String, ByVal formIcon As Icon, ByRef szDefaultSize As Size) As frmMDIChild
    ''' <summary>
    ''' Put the specified form into its own MDI child.
    ''' </summary>
    ''' <param name="frm">The form to put into an MDI child.</param>
    ''' <remarks></remarks>
    Friend Function AddMDIChild(ByVal frm As frmPWStdForm, UniqueName As String, ByVal title As String, formIcon As Icon, ByRef szDefaultSize As Size) As frmMDIChild
        ' On the thread stored in m_Thread the work is done directly. From any other thread it is
        ' marshalled to this form's thread with Invoke.
        If m_Thread Is Thread.CurrentThread Then
            AddMDIChild = IntAddMDIChild(frm, UniqueName, title, formIcon, szDefaultSize)
        Else
            Dim args As Object() = New Object() {frm, UniqueName, title, formIcon, szDefaultSize}
            ' Invoke blocks until the form's thread has finished the call, so the returned child
            ' is fully set up.
            AddMDIChild = CType(Invoke(m_AddMDIChildDelegate, args), frmMDIChild)
            ' The delegate call writes the ByRef size back into args(4). Copying it out gives a
            ' caller on another thread the same size that a direct call would have returned.
            szDefaultSize = CType(args(4), Size)
        End If
    End Function

    ''' <summary>
    ''' Reuses the MDI child whose Tag equals UniqueName, or creates one that hosts frm without a
    ''' border. Title and icon are updated either way. The size comes from the classic MDI profile
    ''' if saved there, otherwise from szDefaultSize. Returns Nothing if an exception occurs.
    ''' </summary>
    Private Function IntAddMDIChild(ByVal frm As frmPWStdForm, ByVal UniqueName As String, ByVal title As String, formIcon As Icon, ByRef szDefaultSize As Size) As frmMDIChild
        IntAddMDIChild = Nothing

        Try
            Dim existingWindow As frmMDIChild
            Dim mdiChild As frmMDIChild
            Dim mdiClientSize As Size
            Dim position As Point
            Dim windowState As FormWindowState

            PWDebug.TraceIn()

            existingWindow = Nothing
            Dim b As Boolean = False
            Dim found As Boolean

            ' Every MDI child must be a frmMDIChild. Any other kind makes the cast throw, and the
            ' method then returns Nothing after the exception is shown.
            For Each c As Control In MdiChildren
                mdiChild = CType(c, frmMDIChild)
                ' An empty UniqueName never matches, so each such call creates a new child.
                If c.Tag = UniqueName And c.Tag <> "" Then
                    existingWindow = mdiChild
                    Exit For
                End If
            Next

            If existingWindow Is Nothing Then ' does not exist
                mdiChild = New frmMDIChild()

                mdiChild.MdiParent = Me
                mdiChild.Tag = UniqueName

                frm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                ' A top-level form cannot be added as a child control, so TopLevel must be False
                ' before AddControl.
                frm.TopLevel = False

                mdiChild.AddControl(frm)
                mdiChild.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
            Else
                mdiChild = existingWindow
            End If

            mdiChild.Text = title
            mdiChild.Icon = formIcon

            mdiChild.Show()
            frm.Visible = True

            ' An empty szDefaultSize is filled with frm's current size and passed back to the
            ' caller through ByRef.
            If szDefaultSize.IsEmpty Then
                szDefaultSize = New Size(frm.Width, frm.Height)
            End If
            found = False

            If ProfileCol.ClassicMDIProfile IsNot Nothing Then
                found = ProfileCol.ClassicMDIProfile.GetMDIChildData(UniqueName, mdiClientSize, position, windowState, b)
            End If
            If found Then
                ' A saved Normal state restores both the client size and the location. For any
                ' other state the size goes through SetNormalSize, and the saved position is not
                ' applied.
                If windowState = FormWindowState.Normal Then
                    mdiChild.ClientSize = New Size(mdiClientSize.Width, mdiClientSize.Height)
                    mdiChild.Location = New Point(position.X, position.Y)
                Else
                    mdiChild.SetNormalSize(mdiClientSize.Width, mdiClientSize.Height)
                End If

                mdiChild.WindowState = windowState
            Else ' not in user profile
                ' Without profile data, only a non-empty szDefaultSize is applied. An empty one
                ' was already replaced by frm's own size above.
                If mdiChild.WindowState = FormWindowState.Normal Then
                    If Not szDefaultSize.IsEmpty() Then
                        mdiChild.ClientSize = New Size(szDefaultSize.Width, szDefaultSize.Height)
                    End If
                Else
                    If Not szDefaultSize.IsEmpty() Then
                        mdiChild.SetNormalSize(szDefaultSize.Width, szDefaultSize.Height)
                    End If
                End If
                ' The maximize program parameter applies only to windows that have no saved
                ' profile data.
                If CBool(ProgramParameterOpenDTMWindowMaximized.Value) Then
                    mdiChild.WindowState = FormWindowState.Maximized
                End If
            End If

            'jetzt alle form-Eigenschaften der Form zuweisen

            frm.Dock = DockStyle.Fill

            ' TriggerOnload runs last, after frm is docked, shown and sized.
            frm.TriggerOnload()

            IntAddMDIChild = mdiChild
            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Activate an existing MDI child.
    ''' </summary>
    ''' <param name="MDIChild">The selected MDI child.</param>
    ''' <remarks></remarks>
    Delegate Sub ActivateMDIChildDelegate(ByVal MDIChild As frmMDIChild)
    ''' <summary>
    ''' If background thread of QuaneVel and main are equal, then InvokeRequired = False, there is direct call
    ''' otherwise there is a switch to the background thread in QuaneVel
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Sub ActivateMDIChild1(ByVal MDIChild As frmMDIChild)
        ' BeginInvoke returns before the activation happens, unlike AddMDIChild, which waits for
        ' its result.
        If m_Thread Is Thread.CurrentThread Then
            IntActivateMDIChild(MDIChild)
        Else
            BeginInvoke(m_ActivateMDIChildDelegate, New Object() {MDIChild})
        End If
    End Sub

    ''' <summary>
    ''' Focus goes to the control hosted in the child when there is one; otherwise the child itself
    ''' is focused.
    ''' </summary>
    Private Sub IntActivateMDIChild(ByVal MDIChild As frmMDIChild)
        Try
            PWDebug.TraceIn()

            DeactivateActiveWindow()
            MDIChild.BringToFront()
            If MDIChild.GetControl IsNot Nothing Then
                MDIChild.GetControl.Focus()
            Else
                MDIChild.Focus()
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Close and remove the specified MDI child.
    ''' </summary>
    ''' <param name="MDIChild">The MDI child to remove.</param>
    ''' <remarks></remarks>
    Delegate Sub RemoveMDIChildDelegate(ByVal MDIChild As frmMDIChild)

    Friend Sub RemoveMDIChild(ByVal MDIChild As frmMDIChild)
        If m_Thread Is Thread.CurrentThread Then
            IntRemoveMDIChild(MDIChild)
        Else
            BeginInvoke(m_RemoveMDIChildDelegate, New Object() {MDIChild})
        End If
    End Sub

    ''' <summary>
    ''' RemoveControl runs before Close and Dispose. Those calls dispose whatever controls the child
    ''' still contains.
    ''' </summary>
    Private Sub IntRemoveMDIChild(ByVal MDIChild As frmMDIChild)
        Try
            PWDebug.TraceIn()

            MDIChild.RemoveControl()
            MDIChild.Close()
            MDIChild.Dispose()
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#Region "ClassicView/TbbedMDI"
    ''' <summary>
    ''' The setter keeps the menus in step: Classic MDI is checked only when not tabbed, Arrange is
    ''' visible only in classic mode, and Rebalance only in tabbed mode. ProgramParameterClassicView
    ''' stores the inverse value.
    ''' </summary>
    Friend Property TabbedMDI() As Boolean
        Get
            TabbedMDI = m_bTabbedMDI
        End Get
        Set(ByVal value As Boolean)
            m_bTabbedMDI = value
            mnClassicMDI.Checked = Not value
            mnArrange.Visible = Not value
            mnRebalance.Visible = value
            ProgramParameterClassicView.Value = Not m_bTabbedMDI
        End Set
    End Property
#End Region

    Friend ReadOnly Property TabbedMDIContainer() As TabbedGroups
        Get
            Return tabgrpMain
        End Get
    End Property

    Delegate Function AddTabPageDelegate(ByVal frm As frmPWStdForm, ByVal UniqueName As String, ByVal title As String, ByVal formIcon As Icon, ByRef szDefaultSize As Size) As TabPage
    ''' <summary>
    ''' Add a new tab page to the existing tabbed groups container.
    ''' </summary>
    ''' <param name="frm">The form to show in the tab page.</param>
    ''' <remarks></remarks>
    Friend Function AddTabPage(ByVal frm As frmPWStdForm, UniqueName As String, ByVal title As String, formIcon As Icon, ByRef szDefaultSize As Size) As TabPage
        If m_Thread Is Thread.CurrentThread Then
            AddTabPage = IntAddTabPage(frm, UniqueName, title, formIcon, szDefaultSize)
        Else
            Dim args As Object() = New Object() {frm, UniqueName, title, formIcon, szDefaultSize}
            ' As in AddMDIChild, the ByRef size comes back through args(4) after the blocking
            ' Invoke.
            AddTabPage = CType(Invoke(m_AddTabPageDelegate, args), TabPage)
            szDefaultSize = CType(args(4), Size)
        End If
    End Function

    ''' <summary>
    ''' Searches every leaf for a page whose Tag equals UniqueName. A match gets a new panel that
    ''' wraps frm and keeps its position. Otherwise a new page is inserted right after the selected
    ''' tab of the active leaf, the first leaf, or a newly added leaf. Returns Nothing if an
    ''' exception occurs.
    ''' </summary>
    Private Function IntAddTabPage(ByVal frm As frmPWStdForm, ByVal UniqueName As String, ByVal title As String, formIcon As Icon, ByRef szDefaultSize As Size) As TabPage
        IntAddTabPage = Nothing

        Try
            Dim leaf As TabGroupLeaf
            Dim ctrs As TabControl
            Dim pg As TabPage
            Dim existingWindow As TabPage
            Dim pnl As Panel

            PWDebug.TraceIn()

            leaf = Nothing
            ctrs = Nothing
            existingWindow = Nothing
            Dim CheckForExistingWindow As Boolean = True

            'find existing tabpage
            Do While GetNextLeaf(leaf)
                ctrs = CType(leaf.GroupControl, TabControl)
                For Each pg In ctrs.TabPages
                    If pg.Tag = UniqueName And pg.Tag IsNot Nothing Then
                        existingWindow = pg
                        ' The Tag of the tab selected before the reuse is kept in the TabControl's
                        ' Tag, but only if nothing is stored there yet. RemoveEmptyTabPages uses
                        ' it to select that tab again.
                        If ctrs.Tag Is Nothing Then
                            ctrs.Tag = ctrs.SelectedTab.Tag
                        End If
                        CheckForExistingWindow = False
                        Exit Do
                    End If
                Next
            Loop

            'Doesn't exists TabPage
            If CheckForExistingWindow = True Then
                existingWindow = New TabPage
            End If

            pnl = New Panel
            frm.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            frm.TopLevel = False
            pnl.Controls.Add(frm)

            ' For an existing page this replaces its previous panel with the new one.
            existingWindow.Control = pnl
            existingWindow.Title = title
            existingWindow.Icon = formIcon

            If CheckForExistingWindow Then
                If tabgrpMain.FirstLeaf IsNot Nothing Then
                    If tabgrpMain.ActiveLeaf IsNot Nothing Then
                        leaf = tabgrpMain.ActiveLeaf
                    Else
                        leaf = tabgrpMain.FirstLeaf
                    End If
                Else
                    leaf = tabgrpMain.RootSequence.AddNewLeaf
                End If

                ' For example, with 4 pages and index 1 selected, the new page is inserted at 2.
                ' With index 3 selected it is appended. With no selection (-1) and at least one
                ' page it is inserted at 0.
                If leaf.TabControl.SelectedIndex < leaf.TabPages.Count - 1 Then
                    leaf.TabPages.Insert(leaf.TabControl.SelectedIndex + 1, existingWindow)
                Else
                    leaf.TabPages.Add(existingWindow)
                End If

                ' Only new pages get their Tag here; a reused page already carries UniqueName.
                existingWindow.Tag = UniqueName
            End If
            frm.Visible = True

            UpdateTabManager(False)

            ' The page is selected after UpdateTabManager has run.
            existingWindow.Selected = True

            If szDefaultSize.IsEmpty Then
                szDefaultSize = New Size(frm.Width, frm.Height)
            End If

            frm.Dock = DockStyle.Fill

            frm.TriggerOnload()

            IntAddTabPage = existingWindow
            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Activate an existing tab page.
    ''' </summary>
    ''' <param name="tbPage">The selected tab page.</param>
    ''' <remarks></remarks>
    Delegate Sub ActivateTabPageDelegate(ByVal tbPage As TabPage)

    Friend Sub ActivateTabPage(ByVal tbPage As TabPage)
        If m_Thread Is Thread.CurrentThread Then
            IntActivateTabPage(tbPage)
        Else
            ' The call is queued to the form's thread, and the caller does not wait for it.
            BeginInvoke(m_ActivateTabPageDelegate, New Object() {tbPage})
        End If
    End Sub

    ''' <summary>
    ''' The page's leaf is made active first, then the page is selected if it is not already active.
    ''' Focus goes to the hosted control, or to the tab group container when the page hosts nothing.
    ''' </summary>
    Private Sub IntActivateTabPage(ByVal tbPage As TabPage)
        Try
            PWDebug.TraceIn()

            DeactivateActiveWindow()

            Dim leaf As TabGroupLeaf = tabgrpMain.LeafForPage(tbPage)
            If leaf IsNot tabgrpMain.ActiveLeaf Then
                tabgrpMain.ActiveLeaf = leaf
            End If

            If tbPage IsNot tabgrpMain.ActiveTabPage Then
                tbPage.Selected = True
            End If
            If GetControlForTabPage(tbPage) IsNot Nothing Then
                GetControlForTabPage(tbPage).Focus()
            Else
                tabgrpMain.Focus()
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first control inside the page's panel, which IntAddTabPage sets to the hosted
    ''' form. Returns Nothing for a Nothing page, a page without a panel, or an empty panel.
    ''' </summary>
    Friend Function GetControlForTabPage(ByVal tbPage As TabPage) As Control
        If tbPage IsNot Nothing AndAlso tbPage.Control IsNot Nothing AndAlso tbPage.Control.Controls.Count > 0 Then
            Return tbPage.Control.Controls(0)
        End If
        Return Nothing
    End Function

    Delegate Sub RemoveTabPageDelegate(ByVal tbPage As TabPage)


    Friend Sub RemoveTabPage(ByVal tbPage As TabPage)
        If m_Thread Is Thread.CurrentThread Then
            IntRemoveTabPage(tbPage)
        Else
            BeginInvoke(m_RemoveTabPageDelegate, New Object() {tbPage})
        End If
    End Sub

    ''' <summary>
    ''' A Nothing page, or one not found in any leaf, removes nothing, but UpdateTabManager still
    ''' runs.
    ''' </summary>
    Private Sub IntRemoveTabPage(ByVal tbPage As TabPage)
        Try
            PWDebug.TraceIn()

            If tbPage IsNot Nothing Then
                Dim leaf As TabGroupLeaf = tabgrpMain.LeafForPage(tbPage)
                If leaf IsNot Nothing Then
                    Dim tbCtrl As TabControl = CType(leaf.GroupControl, TabControl)
                    ' The page's Control is cleared before the page leaves its TabControl, so the
                    ' page no longer holds the panel.
                    tbPage.Control = Nothing
                    tbCtrl.TabPages.Remove(tbPage)
                End If
            End If
            UpdateTabManager(False)

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes, across every leaf, the pages whose Control is Nothing, then selects the tab
    ''' remembered in the TabControl's Tag again.
    ''' </summary>
    Private Sub RemoveEmptyTabPages()
        Try
            PWDebug.TraceIn()

            Dim leaf As TabGroupLeaf = Nothing
            Dim tbCtrl As TabControl = Nothing

            While GetNextLeaf(leaf)
                tbCtrl = CType(leaf.GroupControl, TabControl)
                Dim selectPage As TabPage = Nothing
                ' The loop runs backwards so that removing a page does not shift the pages still
                ' to be visited. With 3 pages it reads indexes 2, 1, then 0.
                For n As Integer = tbCtrl.TabPages.Count To 1 Step -1
                    Dim tbPage As TabPage = tbCtrl.TabPages(n - 1)
                    If tbPage.Control Is Nothing Then
                        tbCtrl.TabPages.Remove(tbPage)
                    Else
                        ' Finds the tab remembered in IntAddTabPage, then forgets it so it is
                        ' restored only once.
                        If tbPage.Tag = tbCtrl.Tag Then
                            tbCtrl.Tag = Nothing
                            selectPage = tbPage
                        End If
                    End If
                Next
                ' Selects it once the empty pages are gone, as removing a page selects its left
                ' neighbour (TabPages_Removing).
                If selectPage IsNot Nothing Then selectPage.Selected = True
            End While

            ' UpdateTabManager runs once, after all leaves have been cleaned.
            UpdateTabManager(False)

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
