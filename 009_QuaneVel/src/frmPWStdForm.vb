' Base form for windows that the main form hosts in one of three ways: as docking content, as a
' tab page, or as a classic MDI child. m_CurPWWinStyle and the three host fields record which host
' wraps the form. ShowWindow picks and creates the host on its first effective call and only
' activates it afterwards. Caption, show and unload requests arrive as Begin/End pairs that run an
' Action method, which raises the matching event and then completes the async result. m_Caption is
' the shared title that UpdateTitle copies to whichever host exists. LoadedEvent is deferred to a
' timer tick after the first activation.
Option Strict On
Option Explicit On

Imports QuaneVel.Internal
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' baseclass each quanevel form should derive from.
''' </summary>
Partial Public Class frmPWStdForm

    Implements IQuaneVelDescriptor
    Implements IQuaneVelInfomation
    Implements IQuaneVelWindow
    Implements IQuaneVelWindow1

    ''' <summary>
    ''' The same object is held three times: once as its class and once through each of two
    ''' interfaces. Version, Company, CompanyIcon, the interface Icon and Name all read from it.
    ''' </summary>
    Private m_PWBase As clsPWBase
    Private m_PWBaseDesc As IQuaneVelDescriptor
    Private m_PWBaseInfo As IQuaneVelInfomation

    ''' <summary>
    ''' Both values come from the constructor and are never changed. m_UiTypInfo also names the
    ''' registry section "Controls\&lt;info&gt;" for window sources and is part of the unique name.
    ''' </summary>
    Private m_UiTyp As QuaneVelEnumUserinterfaceType
    Private m_UiTypInfo As String

    ''' <summary>
    ''' Describes the owner of this window. Its ObjectTyp chooses where ShowWindow reads control
    ''' settings, and its Id is part of the unique name.
    ''' </summary>
    Private m_Source As IQuaneVelDescriptor
    ''' <summary>
    ''' Ensures OnActivated calls TriggerOnload on the first activation only.
    ''' </summary>
    Private m_Initialized As Boolean

    ''' <summary>
    ''' Starts True, so a form that never loaded counts as closed. OnLoad clears it, and an
    ''' uncancelled OnClosing sets it again.
    ''' </summary>
    Protected m_bIsClosed As Boolean = True
    ''' <summary>
    ''' Set in OnLoad. ActionUnload calls Close on a loaded form but disposes a form that never
    ''' loaded.
    ''' </summary>
    Private m_bIsLoaded As Boolean = False

    ''' <summary>
    ''' The three host references. ShowWindow sets at most one of them, while UpdateTitle,
    ''' UpdateIcon and GetMyForm test each one for Nothing before using it.
    ''' </summary>
    Private m_MDIChild As frmMDIChild
    Private m_TabPage As Crownwood.DotNetMagic.Controls.TabPage
    Private m_Content As Crownwood.DotNetMagic.Docking.Content
    ''' <summary>
    ''' Records whether the control settings asked for docking. It is set even when AddContent
    ''' returns Nothing.
    ''' </summary>
    Private m_bIsDocking As Boolean = False

    ''' <summary>
    ''' Which host currently wraps the form. pwsNone makes ShowWindow build a host, and any other
    ''' value makes it only activate the existing one.
    ''' </summary>
    Private m_CurPWWinStyle As PWWinStyle = PWWinStyle.pwsNone

    ''' <summary>
    ''' Built anew by ShowWindow each time it creates a host. It is Nothing until then, and
    ''' AttachToContent passes it on as it stands.
    ''' </summary>
    Private m_CtrlInfo As ControlInfo
    ''' <summary>
    ''' Set through UniqueName, which forwards each new value to the docking content when one
    ''' exists.
    ''' </summary>
    Private m_UniqueName As String

    ''' <summary>
    ''' Passed as the size when a tab page or MDI child host is created.
    ''' </summary>
    Private m_DefaultMDISize As Size

    Private m_QuaneVelWindow As Boolean
    Private m_ChildWindow As Boolean

    ''' <summary>
    ''' Single store for the title. OnTextChanged and ActionSetCaption write it, UpdateTitle pushes
    ''' it to the hosts, and OnHandleCreated writes it back to Text.
    ''' </summary>
    Private m_Caption As String
    ''' <summary>
    ''' The two caption parts are only stored and returned by GetCaptionParts. They never feed into
    ''' m_Caption.
    ''' </summary>
    Private m_CaptionPart1 As String
    Private m_CaptionPart2 As String

    ''' <summary>
    ''' Set by ActionUnload once UnloadValidEvent passes, so the Close that follows skips the
    ''' validation and UnloadEvent in OnClosing instead of raising them a second time.
    ''' </summary>
    Private m_ValidatedFlag As Boolean
    ''' <summary>
    ''' Serves as both Id and ControlId. ControlId becomes the last registry key segment for add-in
    ''' sources.
    ''' </summary>
    Private m_Id As String

    Private m_SynchronizedClose As Boolean = False
    Private m_OnLoadTriggered As Boolean = False

    ''' <summary>
    ''' Host kinds. The value is stored in m_CurPWWinStyle and selects the activation call in
    ''' ShowWindow.
    ''' </summary>
    Public Enum PWWinStyle
        pwsNone = 0
        pwsClassicMDI = 1
        pwsTabbedMDI = 2
        pwsDocking = 3
    End Enum

    ''' <summary>
    ''' disable creating instance
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Stores every argument before anything can read it. Each window creates its own clsPWBaseCls
    ''' instance for the descriptor and information members.
    ''' </summary>
    Public Sub New(id As String, quanevelwindow As Boolean, childwindow As Boolean, src As IQuaneVelDescriptor, typ As QuaneVelEnumUserinterfaceType, typinfo As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Id = id

        m_QuaneVelWindow = quanevelwindow
        m_ChildWindow = childwindow

        m_PWBase = New PWUtil5.clsPWBaseCls
        m_PWBaseDesc = m_PWBase
        m_PWBaseInfo = m_PWBase

        m_Source = src
        m_UiTyp = typ
        m_UiTypInfo = typinfo

        ' Builds a Regular copy of the system menu font, sized in points, so the form and any
        ' controls inheriting Font use the menu typeface and size.
        Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, FontStyle.Regular, GraphicsUnit.Point)

    End Sub

    ''' <summary>
    ''' Hides the base Icon so that setting it through this type also updates the hosts. Setting it
    ''' through a plain Form reference goes only to the base setter, and UpdateIcon does not run.
    ''' </summary>
    Public Overloads Property Icon As Icon
        Get
            Return MyBase.Icon
        End Get
        Set(value As Icon)
            MyBase.Icon = value
            UpdateIcon()
        End Set
    End Property

    ''' <summary>
    ''' Copies the icon to each existing host. For docking content it also updates the form that
    ''' holds the content, unless that is the main form, so the main window keeps its own icon.
    ''' Errors are reported through PWDebug.ShowException, not rethrown.
    ''' </summary>
    Private Sub UpdateIcon()
        Try
            PWDebug.TraceIn()
            If m_MDIChild IsNot Nothing Then
                m_MDIChild.Icon = Icon
            End If
            If m_TabPage IsNot Nothing Then
                m_TabPage.Icon = Icon
            End If
            If m_Content IsNot Nothing Then
                If m_Content IsNot Nothing Then
                    m_Content.Icon = Icon

                    If m_Content.ParentWindowContent IsNot Nothing Then
                        Dim frm = m_Content.ParentWindowContent.FindForm
                        If frm IsNot Nothing AndAlso frm IsNot MainForm Then
                            frm.Icon = Icon
                        End If
                    End If

                End If
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the MDI child host and resets the style to pwsNone, so a later ShowWindow builds a
    ''' fresh host. Dock is set to None first.
    ''' </summary>
    Public Sub DetachFromMDIChild()
        Dock = DockStyle.None
        MainForm.RemoveMDIChild(m_MDIChild)
        m_MDIChild = Nothing
        m_CurPWWinStyle = PWWinStyle.pwsNone
    End Sub

    ''' <summary>
    ''' The style changes only when the main form actually returns a host. The title and icon
    ''' refresh in any case, and UpdateTitle and UpdateIcon skip hosts that are Nothing.
    ''' </summary>
    Public Sub AttachToMDIChild()
        m_MDIChild = MainForm.AddMDIChild(Me, UniqueName, m_Caption, Icon, m_DefaultMDISize)
        UpdateTitle()
        UpdateIcon()
        If m_MDIChild IsNot Nothing Then
            m_CurPWWinStyle = PWWinStyle.pwsClassicMDI
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as DetachFromMDIChild, for the tab page host.
    ''' </summary>
    Public Sub DetachFromTabPage()
        MainForm.RemoveTabPage(m_TabPage)
        m_TabPage = Nothing
        m_CurPWWinStyle = PWWinStyle.pwsNone
    End Sub

    ''' <summary>
    ''' Same pattern as AttachToMDIChild. The style becomes pwsTabbedMDI only when a tab page is
    ''' returned.
    ''' </summary>
    Public Sub AttachToTabPage()
        m_TabPage = MainForm.AddTabPage(Me, UniqueName, m_Caption, Icon, m_DefaultMDISize)
        UpdateTitle()
        UpdateIcon()
        If m_TabPage IsNot Nothing Then
            m_CurPWWinStyle = PWWinStyle.pwsTabbedMDI
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the docking content host.
    ''' </summary>
    Public Sub DetachFromContent()
        MainForm.RemoveContent(m_Content)
        m_Content = Nothing
        m_CurPWWinStyle = PWWinStyle.pwsNone
    End Sub

    ''' <summary>
    ''' Passes m_CtrlInfo, which ShowWindow fills, together with the unique name, caption and icon.
    ''' The style becomes pwsDocking only when content is returned.
    ''' </summary>
    Public Sub AttachToContent()
        m_Content = MainForm.AddContent(Me, m_CtrlInfo, UniqueName, m_Caption, Icon)
        UpdateTitle()
        UpdateIcon()
        If m_Content IsNot Nothing Then
            m_CurPWWinStyle = PWWinStyle.pwsDocking
        End If
    End Sub

    Friend WriteOnly Property SynchronizedClose() As Boolean
        Set(ByVal value As Boolean)
            m_SynchronizedClose = value
        End Set
    End Property

    ''' <summary>
    ''' True before OnLoad and after any OnClosing that was not cancelled. ActionUnload checks it
    ''' before removing hosts.
    ''' </summary>
    Friend ReadOnly Property IsClosed() As Boolean
        Get
            Return m_bIsClosed
        End Get
    End Property

    Friend Overridable ReadOnly Property ControlId() As String
        Get
            Return m_Id
        End Get
    End Property

    ''' <summary>
    ''' Routed through GetMyForm, so minimizing or maximizing acts on the MDI child or on the form
    ''' holding the content rather than on this embedded form.
    ''' </summary>
    Friend Property WindowState() As FormWindowState
        Get
            Return GetMyForm.WindowState
        End Get
        Set(ByVal value As FormWindowState)
            GetMyForm.WindowState = value
        End Set
    End Property

    Friend ReadOnly Property MDIChild() As frmMDIChild
        Get
            Return m_MDIChild
        End Get
    End Property

    Friend ReadOnly Property TabPage() As Crownwood.DotNetMagic.Controls.TabPage
        Get
            Return m_TabPage
        End Get
    End Property

    Friend ReadOnly Property Content() As Crownwood.DotNetMagic.Docking.Content
        Get
            Return m_Content
        End Get
    End Property

    Friend ReadOnly Property IsDocking() As Boolean
        Get
            Return m_bIsDocking
        End Get
    End Property


    Friend ReadOnly Property CurrentPWWinStyle() As PWWinStyle
        Get
            Return m_CurPWWinStyle
        End Get
    End Property

    ''' <summary>
    ''' The setter forwards the value to existing docking content, which keeps the content's name in
    ''' step with the window.
    ''' </summary>
    Friend Property UniqueName() As String
        Get
            Return m_UniqueName
        End Get
        Set(ByVal value As String)
            m_UniqueName = value
            If m_Content IsNot Nothing Then
                m_Content.UniqueName = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only enables timLoad, so LoadedEvent is raised later from the timer tick and not inside
    ''' OnActivated.
    ''' </summary>
    Friend Sub TriggerOnload()
        If Not m_OnLoadTriggered Then
            m_OnLoadTriggered = False
            Me.timLoad.Enabled = True
        End If
    End Sub

    Friend Property QuaneVelWindow() As Boolean
        Get
            Return m_QuaneVelWindow
        End Get
        Set(ByVal value As Boolean)
            m_QuaneVelWindow = value
        End Set
    End Property

    Friend ReadOnly Property ChildWindow() As Boolean
        Get
            Return m_ChildWindow
        End Get
    End Property

    Friend Property DefaultMDISize() As Size
        Get
            Return m_DefaultMDISize
        End Get
        Set(ByVal value As Size)
            m_DefaultMDISize = value
        End Set
    End Property

    ''' <summary>
    ''' Checks the MDI child first, then the form containing the docking content (the main form when
    ''' the content is docked), and otherwise returns Me. A tab page host is not checked, so a
    ''' tabbed window returns Me.
    ''' </summary>
    Private Function GetMyForm() As Form
        Dim frm As Form = Nothing

        If m_MDIChild IsNot Nothing Then
            frm = m_MDIChild
        ElseIf m_Content IsNot Nothing AndAlso m_Content.ParentWindowContent IsNot Nothing Then
            frm = m_Content.ParentWindowContent.FindForm
        End If
        If frm Is Nothing Then
            frm = Me
        End If
        GetMyForm = frm

    End Function

#Region "IQuaneVelDescriptor"

    Public Overridable ReadOnly Property Id As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
        Get
            Return m_Id
        End Get
    End Property

    ''' <summary>
    ''' Always ID_PWWINDOW. ShowWindow's ID_PWWINDOW branch applies when the source reports this
    ''' type.
    ''' </summary>
    Public Overridable ReadOnly Property ObjectTyp As JALREFEN.Enumerations.QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumObjectTyp.ID_PWWINDOW
        End Get
    End Property

#End Region

#Region "IQuaneVelInfomation"

    ''' <summary>
    ''' Implements IQuaneVelDescriptor.Version, although it sits in this region. It reads the
    ''' version from the PWUtil5 object, not from this form.
    ''' </summary>
    Public Overridable ReadOnly Property Version() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
        Get
            Return m_PWBaseDesc.Version
        End Get
    End Property

    Public Overridable ReadOnly Property Company() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Company
        Get
            Return m_PWBaseInfo.Company
        End Get
    End Property

    Public Overridable ReadOnly Property CompanyIcon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.CompanyIcon
        Get
            Return m_PWBaseInfo.CompanyIcon
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Description
        Get
            Return "QuaneVel Window"
        End Get
    End Property

    ''' <summary>
    ''' Private because the form already has a public Icon. It returns the PWUtil5 object's icon,
    ''' not the icon shown on the window.
    ''' </summary>
    Private ReadOnly Property IQuaneVelInfomation_Icon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.Icon
        Get
            Return m_PWBaseInfo.Icon
        End Get
    End Property

    Public Overridable ReadOnly Property IQuaneVelInfomation_Name() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Name
        Get
            Return m_PWBaseInfo.Name
        End Get
    End Property

#End Region

#Region "IQuaneVelProgress"

    Public Overridable Function BeginProgress(progress As Single, statetext As String, callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginProgress
        Return Nothing
    End Function

    Public Overridable Sub EndProgress(asyncResult As System.IAsyncResult) Implements JALREFEN.Interfaces.IQuaneVelWindow.EndProgress
    End Sub

#End Region

#Region "IQuaneVelWindow"

    ''' <summary>
    ''' Runs on the GUI thread through GUIThreadInvoker. Setting Text triggers OnTextChanged, which
    ''' stores the same value in m_Caption again and calls UpdateTitle. Any error is swallowed.
    ''' </summary>
    Protected Overridable Sub GUIThreadSetCaption()
        Try
            Me.Text = m_Caption

        Catch
            'ignore
        End Try

    End Sub

    ''' <summary>
    ''' Stores the caption and then queues the Text update with BeginInvoke, so a True result means
    ''' the update was queued, not applied. SetCaptionEvent is raised before the async result
    ''' completes, on both outcomes, carrying the invoke id.
    ''' </summary>
    Private Sub ActionSetCaption(state As Object)

        Try
            PWDebug.TraceIn()

            Dim res As Boolean = False
            Dim par As ActionParameterResult1(Of String) = TryCast(state, ActionParameterResult1(Of String))
            Dim asyncResult As AsyncResult(Of Boolean) = TryCast(par.AsyncResult, AsyncResult(Of Boolean))
            Dim ex As Exception = Nothing

            Try
                m_Caption = par.Result1
                PWPOUiKernel.GUIThreadInvoker.BeginInvoke(New Action(AddressOf GUIThreadSetCaption))
                res = True
            Catch excpt As Exception
                ex = excpt
            End Try

            RaiseEvent SetCaptionEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(par.InvokeId, res, ex))
            If ex Is Nothing Then
                asyncResult.SetAsCompleted(res, False)
            Else
                asyncResult.SetAsCompleted(ex, False)
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Wraps the callback and state in an AsyncResult(Of Boolean) and passes the invoke id and
    ''' caption as the single typed parameter. Unlike Show and Unload, no GUI invoker is passed to
    ''' StartAction.
    ''' </summary>
    Public Function BeginSetCaption(ByVal invokeid As String, ByVal caption As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginSetCaption
        Return AsyncResultFactory.StartAction(New ActionParameterResult1(Of String)(New AsyncResult(Of Boolean)(callback, state), invokeid, caption), AddressOf ActionSetCaption)
    End Function

    ''' <summary>
    ''' EndActionBool returns the Boolean that the action passed to SetAsCompleted.
    ''' </summary>
    Public Function EndSetCaption(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndSetCaption
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' Does nothing unless this is a child window and the main form exists. Example: a source of
    ''' type ID_PWWINDOW with UiTypInfo "Editor" reads settings under the registry path plus "PWPO",
    ''' section "Controls\Editor". Dockable settings give docking content. Otherwise TabbedMDI
    ''' chooses between a tab page and an MDI child. If the main form returns no host, the style
    ''' stays pwsNone, so the next call builds a new ControlInfo and tries again.
    ''' </summary>
    Protected Overridable Sub ShowWindow()
        Dim subkey As String

        Try
            subkey = QuaneVelSystemInformation.LocalMachineRegistryPath

            If Me.ChildWindow And MainForm IsNot Nothing Then
                If m_CurPWWinStyle = PWWinStyle.pwsNone Then
                    m_CtrlInfo = New ControlInfo(False)

                    ' Source types other than add-in and window leave m_CtrlInfo unevaluated, so
                    ' its IsDockable value is whatever the ControlInfo(False) constructor gave.
                    If m_Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWADDIN Then
                        ' An add-in without a wrapper also leaves the settings unevaluated, but a
                        ' host is still created.
                        Dim wrp = PWPO.GetAddinWrapper(m_Source.Id)
                        If wrp IsNot Nothing Then
                            m_CtrlInfo.Evaluate(wrp.AddinDesc.RegBasePath, wrp.AddinDesc.RegSection & "\" & "Controls\" & ControlId)
                        End If
                    ElseIf m_Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWWINDOW Then
                        m_CtrlInfo.Evaluate(subkey & "PWPO", "Controls\" & m_UiTypInfo)
                    End If
                    UniqueName = modWindow.BuildUniqueName(m_Source.Id, UiTyp, m_UiTypInfo)
                    If m_CtrlInfo.IsDockable Then
                        m_bIsDocking = True
                        m_Content = MainForm.AddContent(Me, m_CtrlInfo, UniqueName, m_Caption, Icon)
                        If m_Content IsNot Nothing Then
                            m_CurPWWinStyle = PWWinStyle.pwsDocking
                        End If
                    Else
                        m_bIsDocking = False
                        If MainForm.TabbedMDI Then
                            m_TabPage = MainForm.AddTabPage(Me, UniqueName, m_Caption, Icon, m_DefaultMDISize)
                            If m_TabPage IsNot Nothing Then
                                m_CurPWWinStyle = PWWinStyle.pwsTabbedMDI
                            End If
                        Else
                            m_MDIChild = MainForm.AddMDIChild(Me, UniqueName, m_Caption, Icon, m_DefaultMDISize)
                            If m_MDIChild IsNot Nothing Then
                                m_CurPWWinStyle = PWWinStyle.pwsClassicMDI
                            End If
                        End If
                    End If
                    UpdateTitle()
                    UpdateIcon()

                End If
                ' Runs on every effective call, so a window that already has a host is brought to
                ' the front again.
                Select Case m_CurPWWinStyle
                    Case PWWinStyle.pwsDocking
                        MainForm.ActivateContent(m_Content)
                    Case PWWinStyle.pwsTabbedMDI
                        MainForm.ActivateTabPage(m_TabPage)
                    Case PWWinStyle.pwsClassicMDI
                        MainForm.ActivateMDIChild1(m_MDIChild)
                End Select
            End If

        Catch
            ' Rethrows the exception unchanged, so failures reach ActionShow and are reported
            ' there.
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' BeginShow passes GUIThreadInvoker, so this method and ShowWindow run on the GUI thread.
    ''' </summary>
    Protected Overloads Sub ActionShow(state As Object)
        Try
            PWDebug.TraceIn()

            Dim res As Boolean = False
            Dim par As ActionParameter = TryCast(state, ActionParameter)
            Dim asyncResult As AsyncResult(Of Boolean) = TryCast(par.AsyncResult, AsyncResult(Of Boolean))
            Dim ex As Exception = Nothing

            Try
                ' The base ShowWindow passes its exceptions on, so ShowEvent reports them as a
                ' failure.
                ShowWindow()
                res = True
            Catch excpt As Exception
                ex = excpt
            End Try

            RaiseEvent ShowEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(par.InvokeId, res, ex))
            If ex Is Nothing Then
                asyncResult.SetAsCompleted(res, False)
            Else
                asyncResult.SetAsCompleted(ex, False)
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Public Function BeginShow(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginShow
        ' The invoker argument makes StartAction run ActionShow through the GUI thread invoker.
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), invokeid), AddressOf ActionShow, PWPOUiKernel.GUIThreadInvoker)
    End Function

    Public Function EndShow(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndShow
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' A form that is already disposed or disposing reports success at once, without events or
    ''' RemoveWindow. Otherwise UnloadValidEvent decides. A cancel completes the async result with
    ''' QuaneVelExceptionValidCancel and leaves the form open. On success the form is closed or
    ''' disposed, and its hosts are removed.
    ''' </summary>
    Private Sub ActionUnload(state As Object)
        Dim res As Boolean = False
        Dim par As ActionParameter
        Dim asyncResult As AsyncResult(Of Boolean)
        Dim cancelled As Boolean = False

        Try
            PWDebug.TraceIn()

            par = TryCast(state, ActionParameter)
            asyncResult = TryCast(par.AsyncResult, AsyncResult(Of Boolean))
            Dim ex As Exception = Nothing

            If Not Me.IsDisposed AndAlso Not Disposing Then
                Dim args As New JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs(par.InvokeId)

                RaiseEvent UnloadValidEvent(Me, args)

                If args.Cancel Then
                    cancelled = True
                    ex = New JALREFEN.Exceptions.QuaneVelExceptionValidCancel
                End If

                If Not cancelled Then
                    ' Must be set before Close, because Close runs OnClosing, which would
                    ' otherwise raise UnloadValidEvent and UnloadEvent again with an empty invoke
                    ' id.
                    m_ValidatedFlag = True
                    Try
                        If m_bIsLoaded Then
                            Close()
                            ' Mono ignores the close of a disabled form (as all are while a modal form
                            ' is shown, e.g. during the project's load actions): its closing and
                            ' disposal run here.
                            If Not IsDisposed AndAlso Not Enabled AndAlso Environment.OSVersion.Platform = PlatformID.Unix Then
                                Dim closing As New System.ComponentModel.CancelEventArgs
                                OnClosing(closing)
                                If Not closing.Cancel Then Dispose()
                            End If
                        Else
                            ' A form that never loaded is disposed directly. m_bIsClosed is still
                            ' True from initialization, so the hosts are then removed below.
                            Dispose()
                        End If
                        ' False only when a Closing handler cancelled the close. The hosts and
                        ' style are then left as they were.
                        If IsClosed Then
                            If (m_MDIChild IsNot Nothing) Then
                                MainForm.RemoveMDIChild(m_MDIChild)
                                m_MDIChild = Nothing
                            End If
                            If (m_TabPage IsNot Nothing) Then
                                MainForm.RemoveTabPage(m_TabPage)
                                m_TabPage = Nothing
                            End If
                            If m_Content IsNot Nothing Then
                                MainForm.RemoveContent(m_Content)
                                m_Content = Nothing
                            End If
                            m_bIsDocking = False
                            m_CurPWWinStyle = PWWinStyle.pwsNone
                        End If

                        res = True
                    Catch excpt As Exception
                        ex = excpt
                    End Try
                End If

                ' Raised for both outcomes. A cancelled validation arrives here with res False and
                ' a QuaneVelExceptionValidCancel.
                Try
                    RaiseEvent UnloadEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs(par.InvokeId, res, ex))
                Catch excpt As Exception
                    PWDebug.ShowException(excpt)
                End Try

                ' Only a successful unload removes the window from PWPO. A cancelled validation or
                ' a failed close keeps it registered.
                If res Then
                    PWPO.RemoveWindow(Me)
                End If
            Else
                ' Covers the disposed case, which finishes as a success without raising any event.
                res = True
            End If

            If ex Is Nothing Then
                asyncResult.SetAsCompleted(res, False)
            Else
                asyncResult.SetAsCompleted(ex, False)
            End If

            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

    End Sub

#End Region

#Region "IQuaneVelWindow"

    ''' <summary>
    ''' Runs ActionUnload on the GUI thread through GUIThreadInvoker, the same way BeginShow runs
    ''' ActionShow.
    ''' </summary>
    Public Function BeginUnload(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow.BeginUnload
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), invokeid), AddressOf ActionUnload, PWPOUiKernel.GUIThreadInvoker)
    End Function

    Public Function EndUnload(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow.EndUnload
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public ReadOnly Property Caption() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.Caption
        Get
            Return m_Caption
        End Get
    End Property

    ''' <summary>
    ''' Raised once per TriggerOnload, from the timer tick after the first activation.
    ''' </summary>
    Public Event LoadedEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.LoadedEvent

    Public Event SetCaptionEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.SetCaptionEvent

    Public Event ShowEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.ShowEvent

    Public Event UnloadEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventActionBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadEvent
    ''' <summary>
    ''' Raised by ActionUnload with the caller's invoke id, and by OnClosing with an empty id for
    ''' closes that ActionUnload did not start.
    ''' </summary>
    Public Event UnloadValidEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelWindow.UnloadValidEvent

    ''' <summary>
    ''' Overridable. The base reports ID_WINDOW_MODAL for every derived window that does not
    ''' override it.
    ''' </summary>
    Public Overridable ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp Implements JALREFEN.Interfaces.IQuaneVelWindow.WindowTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumWindowTyp.ID_WINDOW_MODAL
        End Get
    End Property

    Public Overridable ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor Implements JALREFEN.Interfaces.IQuaneVelWindow.Source
        Get
            Return m_Source
        End Get
    End Property

    Public Overridable ReadOnly Property UiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTypInfo
        Get
            Return m_UiTypInfo
        End Get
    End Property

    Public Overridable ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTyp
        Get
            Return m_UiTyp
        End Get
    End Property

    ''' <summary>
    ''' Runs the same ActionUnload as the IQuaneVelWindow overload.
    ''' </summary>
    Private Function BeginUnload(invokeid As String, verbose As Boolean, callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow1.BeginUnload
        Return AsyncResultFactory.StartAction(New ActionParameter(New AsyncResult(Of Boolean)(callback, state), invokeid), AddressOf ActionUnload, PWPOUiKernel.GUIThreadInvoker)
    End Function

    Private Function CancelUnload(result As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow1.CancelUnload
        Return False
    End Function

    ''' <summary>
    ''' Nothing becomes the default CancellationToken, which can never be cancelled. Derived windows
    ''' override this to supply a real token.
    ''' </summary>
    Protected Overridable ReadOnly Property ProgressCancellationToken As Threading.CancellationToken Implements JALREFEN.Interfaces.IQuaneVelWindow1.ProgressCancellationToken
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "Form Stuff"

    ''' <summary>
    ''' The flags change only after the base Load handlers have run.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
        m_bIsClosed = False
        m_bIsLoaded = True
    End Sub

    Protected Overrides Sub OnActivated(e As System.EventArgs)
        MyBase.OnActivated(e)
        If Not m_Initialized Then
            m_Initialized = True
            TriggerOnload()
        End If
    End Sub

    ''' <summary>
    ''' Handles closes that ActionUnload did not start, such as the user closing the window. It
    ''' validates and raises UnloadEvent itself with an empty invoke id and success True.
    ''' UnloadEvent is raised before MyBase.OnClosing, so Closing handlers run after it.
    ''' </summary>
    Protected Overrides Sub OnClosing(ev As System.ComponentModel.CancelEventArgs)
        Dim cancel As Boolean = False

        If Not m_ValidatedFlag Then ' show only if not already validated
            Dim args As New JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs("")
            RaiseEvent UnloadValidEvent(Me, args)
            If args.Cancel Then
                cancel = True
            End If

            If Not cancel Then
                RaiseEvent UnloadEvent(Me, New JALREFEN.EventArgs.QuaneVelEventActionBaseArgs("", True, Nothing))
            End If
        End If

        ' Assigned rather than combined, so any earlier Cancel value in ev is replaced before the
        ' Closing handlers see it.
        ev.Cancel = cancel
        MyBase.OnClosing(ev)
        If Not ev.Cancel Then
            ' Marked closed only when neither validation nor a Closing handler cancelled.
            ' ActionUnload relies on this through IsClosed.
            m_bIsClosed = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps m_Caption equal to Text, whoever set Text, and then pushes the title to the hosts.
    ''' </summary>
    Protected Overrides Sub OnTextChanged(ByVal e As System.EventArgs)
        MyBase.OnTextChanged(e)
        m_Caption = Me.Text

        UpdateTitle()
    End Sub

    ''' <summary>
    ''' Sets the MDI child's text, the content's Title and FullTitle, and the caption of a floating
    ''' form that holds the content. For a tab page it only asks the main form to shrink the tab
    ''' pages. Errors are reported, not thrown.
    ''' </summary>
    Private Sub UpdateTitle()
        Try
            PWDebug.TraceIn()
            If m_MDIChild IsNot Nothing Then
                m_MDIChild.Text = m_Caption
            End If
            If m_TabPage IsNot Nothing Then
                MainForm.ShrinkTabPages()
            End If
            If m_Content IsNot Nothing Then
                m_Content.Title = m_Caption
                m_Content.FullTitle = m_Caption
                If m_Content.ParentWindowContent IsNot Nothing Then

                    Dim frm = m_Content.ParentWindowContent.FindForm
                    If frm IsNot Nothing AndAlso frm IsNot MainForm Then
                        frm.Text = m_Caption
                    End If
                End If
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Always returns True and leaves the displayed title unchanged.
    ''' </summary>
    Public Function SetCaptionParts(ByVal sPart1 As String, ByVal sPart2 As String) As Boolean

        m_CaptionPart1 = sPart1
        m_CaptionPart2 = sPart2

        Return True

    End Function

    ''' <summary>
    ''' Resets both outputs to "" first, so a part that is Nothing comes back as "". Example: part 1
    ''' Nothing and part 2 "Draft" gives ("", "Draft") and True. Both parts empty gives ("", "") and
    ''' False.
    ''' </summary>
    Public Function GetCaptionParts(ByRef sPart1 As String, ByRef sPart2 As String) As Boolean

        Dim bState As Boolean = False

        sPart1 = ""
        sPart2 = ""

        If (Not IsNothing(m_CaptionPart1) AndAlso m_CaptionPart1.Length > 0) Or
           (Not IsNothing(m_CaptionPart2) AndAlso m_CaptionPart2.Length > 0) Then

            If Not IsNothing(m_CaptionPart1) Then
                sPart1 = m_CaptionPart1
            End If

            If Not IsNothing(m_CaptionPart2) Then
                sPart2 = m_CaptionPart2
            End If

            bState = True

        End If

        Return bState

    End Function

    ''' <summary>
    ''' Writes the stored caption back to Text once the window handle exists. A caption that is
    ''' Nothing gives an empty Text.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)

        Me.Text = m_Caption

    End Sub

    ''' <summary>
    ''' Disables the timer before raising the event, so each TriggerOnload produces one LoadedEvent
    ''' even if a handler pumps messages.
    ''' </summary>
    Private Sub timLoad_Tick(ByVal sender As System.Object, ByVal ev As System.EventArgs) Handles timLoad.Tick
        Try
            PWDebug.TraceIn()
            Me.timLoad.Enabled = False
            RaiseEvent LoadedEvent(Me, New JALREFEN.EventArgs.QuaneVelEventBaseArgs)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
