' Hosts one embedded IQuaneVelControl in a window and manages its life from loading to unloading.
' The control is either passed to the constructor or created by LoadControl. LoadControl makes a
' print control, asks a project-node source for one, or loads one by prog id. It then adds the
' control, sizes the window from the control's StandardSize, picks an icon and subscribes to the
' node's caption, icon and online-state events. ShowWindow shows the window modally through
' ShowDialog or unmodally through the base class. OnHandleCreated completes the opener's async
' result, OnLoad fires the loaded callback, and language changes reach the control through the
' MainLanguage registration. OnClosing unloads the control, can cancel the close, removes the node
' handlers and saves the position of sizable modal windows.
#Region "Imports"
Imports System
Imports System.ComponentModel
Imports System.Threading

Imports PWUtil5
Imports JALREFEN
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports JALREFEN.EventArgs
Imports JALREFEN.ExtensionMethods
#Region "Imports JALREFENIntern"
Imports JALREFEN.Intern.Interfaces
#End Region
#End Region

Namespace QuaneVel
''' *****************************************************************************************************************
Public Class frmUiWindow
    Implements PWUtil5.IPWLanguage

#Region "DelegatesFunktionsaufrufe aus unterschiedlichen Thread Ablaufen Invoked durchführen"
    ''' <summary>
    ''' These delegates let ProjectNode_Caption and ProjectNode_Icon marshal SetCaption and SetIcon
    ''' onto the form's thread with BeginInvoke when a project node raises its events on another
    ''' thread.
    ''' </summary>
    Private Delegate Sub DelegateSetCaption()

    Private Delegate Sub DelegateSetIcon(ByVal icon As Icon)
#End Region

#Region " Private membervariables "
    ''' <summary>
    ''' The embedded control. It comes from the constructor or from LoadControl. It is set back to
    ''' Nothing when InitializeControl fails and after a project node's unload succeeds in
    ''' OnClosing.
    ''' </summary>
    Private m_PWCtrl As IQuaneVelControl = Nothing
    Private m_ctrlinfo As ControlInfo
    ''' <summary>
    ''' Stays True until the first OnVisibleChanged, so the modal resize and the position restore
    ''' run only once per window.
    ''' </summary>
    Private m_InitSize As Boolean = True
    ''' <summary>
    ''' Raised from OnLoad through the delegate's BeginInvoke, with m_Invokeid, so the opener can
    ''' match the loaded window to its request.
    ''' </summary>
    Private m_WindowloadedCallback As EventHandler(Of QuaneVelEventWindowArgs) = Nothing
    Private m_Invokeid As String = ""
    ''' <summary>
    ''' The opener's pending result. OnHandleCreated completes it only once, even if the handle is
    ''' created again.
    ''' </summary>
    Private m_OpenWindowResult As AsyncResult(Of String) = Nothing
    ''' <summary>
    ''' The caption text as the base class last set it. SetCaption puts the node's tag name and
    ''' offline marker in front of this text, so rebuilding the caption does not stack prefixes.
    ''' </summary>
    Private m_Caption As String
    ''' <summary>
    ''' 0 means no language has been applied yet. Update stores MainLanguage.SelectedLCID here even
    ''' before the control exists, and LoadControl then pushes that value to the control.
    ''' </summary>
    Private m_CurrentLanguageId As Integer = 0
    ''' <summary>
    ''' Set only after the control has been added to the form. Update uses it so that it does not
    ''' call BeginSetLanguage on a control that has not been initialized.
    ''' </summary>
    Private m_PWCtrlInitialized As Boolean = False
    ''' <summary>
    ''' Picks the ShowDialog path in ShowWindow, and moves the control's show notification from
    ''' ShowWindow to OnShown.
    ''' </summary>
    Private m_ModalWindow As Boolean = False
#End Region

    'Metode die den Form Viewtyp Modal / Unmodal regelt 
    Public Overloads Function ShowDialog(ByVal parent As Form) As Boolean
        Dim result_ As Boolean = False
        Dim DisplayTyp_ As QuaneVelEnumWindowDisplayTyp
        Dim supportdisplaytypinfo_ As Boolean

        ' LoadControl creates or reuses the control and also reports the display type and whether
        ' it is supported. If it fails, no dialog is shown.
        If LoadControl(Source, UiTyp, UiTypInfo, DisplayTyp_, supportdisplaytypinfo_) Then
            Me.StartPosition = FormStartPosition.CenterScreen
            Dim language_ As JALREFEN.Interfaces.IQuaneVelSystemInformation
            Dim registrypath As String
            language_ = QuaneVelSystemInformation
            registrypath = language_.LocalMachineRegistryPath
            ' The ControlInfo only supplies SizableBorder, and only when no display type is
            ' reported. An addin source is looked up under the addin's registry base and section
            ' plus "\Controls\" and ControlId. A PWPO source is looked up under the machine
            ' registry path plus "PWPO" and "Controls\" with UiTypInfo. Any other object type
            ' leaves the ControlInfo as it was constructed.
            m_ctrlinfo = New ControlInfo(False)
            If Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWADDIN Then
                Dim Addin As clsAddinWrapper
                Addin = PWPO.GetAddinWrapper(Source.Id)
                If Addin IsNot Nothing Then
                    m_ctrlinfo.Evaluate(Addin.AddinDesc.RegBasePath, Addin.AddinDesc.RegSection & "\Controls\" & ControlId)
                End If
            ElseIf Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWPO Then
                m_ctrlinfo.Evaluate(registrypath & "PWPO", "Controls\" & UiTypInfo)
            End If
            Dim sizableborder As Boolean
            ' A reported display type takes precedence over the registry. ID_STANDARD gives a
            ' sizable border with a maximize box, and any other type gives a fixed dialog. For
            ' example, a reused control with a project-node source comes back as ID_STANDARD and
            ' supported, so its window is sizable.
            If supportdisplaytypinfo_ Then
                sizableborder = (DisplayTyp_ = QuaneVelEnumWindowDisplayTyp.ID_STANDARD)
            Else
                sizableborder = m_ctrlinfo.SizableBorder
            End If
            MyBase.FormBorderStyle = IIf(sizableborder, Windows.Forms.FormBorderStyle.Sizable, FormBorderStyle.FixedDialog)
            MyBase.MaximizeBox = sizableborder
            MyBase.MinimizeBox = False

            If MainForm IsNot Nothing Then
                MainForm.CloseMenu()
            End If
            ' Blocks until the dialog closes. The control's show notification for this case is
            ' sent from OnShown.
            MyBase.ShowDialog(parent)
        End If
        Return (result_)
    End Function

#Region " Constructor "
    Public Sub New(ByVal id As String _
                , ByVal invokeid As String _
                , ByVal childwindow As Boolean _
                , ByVal src As JALREFEN.Interfaces.IQuaneVelDescriptor _
                , ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType _
                , ByVal typinfo As String _
                , ByVal windowloadedcallback As EventHandler(Of QuaneVelEventWindowArgs) _
                , ByVal ctrl As IQuaneVelControl _
                , ByVal modalwindow As Boolean _
                , ByVal result As AsyncResult(Of String))

        MyBase.New(id, True, childwindow, src, typ, typinfo)
        Me.m_ModalWindow = modalwindow
        m_OpenWindowResult = result
        Me.m_PWCtrl = ctrl
        m_WindowloadedCallback = windowloadedcallback
        m_Invokeid = invokeid

        InitializeComponent()
        '
        Me.Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, FontStyle.Regular, GraphicsUnit.Point)

        ' registration
        MainLanguage.Add(Me)

    End Sub

#End Region

#Region " QuaneVelControl "

    ''' <summary>
    ''' Runs LoadControl under a wait cursor and returns True only when a control was obtained and
    ''' initialized. An exception is shown through PWDebug and gives False, and the previous cursor
    ''' is restored on both paths. The support flag is passed as a literal, so the value LoadControl
    ''' writes to it is discarded.
    ''' </summary>
    Public Function InitializePWControl() As Boolean

        Dim myCursor As Cursor = Windows.Forms.Cursor.Current
        Dim successfully As Boolean = False

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Dim DisplayTyp As QuaneVelEnumWindowDisplayTyp
        Try
            PWDebug.TraceIn()
            If LoadControl(Source, UiTyp, UiTypInfo, DisplayTyp, False) Then
                successfully = True
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            Windows.Forms.Cursor.Current = myCursor
            PWDebug.ShowException(ex)
        End Try
        Windows.Forms.Cursor.Current = myCursor

        Return (successfully)

    End Function

#End Region

#Region " Properties "
    ' Id of QuaneVelControl
    Friend Overrides ReadOnly Property ControlId() As String
        Get
            ' Falls back in order: the embedded control's Id, then the source's Id, then the
            ' window's own descriptor Id.
            If m_PWCtrl IsNot Nothing Then
                Return (m_PWCtrl.Id)
            ElseIf Source IsNot Nothing Then
                Return (Source.Id)
            Else
                Return (DirectCast(Me, IQuaneVelDescriptor).Id)
            End If
        End Get
    End Property

    ' IIcon
    Private Sub SetIcon(ByVal icon As Icon)
        Me.Icon = icon
    End Sub

    ''' <summary>
    ''' Only project-node sources get a rebuilt caption; any other source keeps the text the base
    ''' class set. Example: tag name "P1", state ID_OSTATE_CONNECTEDOFFLINE and m_Caption "Setup"
    ''' give the text "P1 # Setup".
    ''' </summary>
    Private Sub SetCaption()
        If Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWPROJECTNODE Then
            Dim node As IQuaneVelProjectNode
            node = CType(Source, IQuaneVelProjectNode)
            Dim state As String
            state = ""
            If node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE Then
                state = "# "
            End If
            SetCaptionParts(node.Tagname, state & m_Caption)
            Me.Text = node.Tagname & " " & state & m_Caption
        End If
    End Sub

#End Region

#Region "LoadControl "
    ''' <summary>
    ''' Gets the control in order: an existing m_PWCtrl, a print control for PW_FRM_PRINT, the
    ''' project node's GetWindowControl, and finally the prog id from GetUserInterfaceProgId. The
    ''' display-type outputs are written only by GetUserInterfaceProgId or by the reuse branch.
    ''' Every other path leaves them as the caller passed them.
    ''' </summary>
    Private Function LoadControl(ByVal src As JALREFEN.Interfaces.IQuaneVelDescriptor, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As Object, ByRef windowdisplaytype As QuaneVelEnumWindowDisplayTyp, ByRef windowdisplaytypesupported As Boolean) As Boolean
        Dim result_ As Boolean = False

        If m_PWCtrl Is Nothing Then
            If typ = QuaneVelEnumUserinterfaceType.PW_FRM_PRINT Then
                '' Es wird der Print Wizard gestarten
                m_PWCtrl = New QuaneVel.Print.ctrlPWPrint
            Else
                Dim src_ As IQuaneVelProjectNodeInt
                Dim ar_ As IAsyncResult
                ' Check if source is IQuaneVelProjectNodeInt
                If TypeOf src Is IQuaneVelProjectNodeInt Then
                    src_ = CType(src, IQuaneVelProjectNodeInt)
                    ' Begin is called with no callback, so EndGetWindowControl waits for the
                    ' control here. An exception is logged at LEVEL1 and control falls through to
                    ' the prog-id path.
                    ar_ = src_.BeginGetWindowControl(typ, typinfo, Nothing, Nothing)
                    If ar_ IsNot Nothing Then
                        Try
                            m_PWCtrl = src_.EndGetWindowControl(ar_)
                        Catch ex As Exception
                            PWDebug.ShowData(EnumLogLevel.LEVEL1, "Exception calling GetWindowControl: " & (ex.Message))
                        End Try
                    End If
                End If
                ' If not, try to load the UI with UseCase.
                If m_PWCtrl Is Nothing Then
                    Dim strProgId As String
                    strProgId = GetUserInterfaceProgId(src, typ, typinfo, windowdisplaytype, windowdisplaytypesupported)
                    If strProgId <> "" Then
                        Dim strackmodul_ As String = ""
                        ' Get Stackmodul
                        If InStr(strProgId, "|") > 0 Then
                            strackmodul_ = clsStringUtil.NextString(strProgId, "|")
                        End If

                        'strProgId is the name of class (e.g. QuaneVel.AddinBase)
                        Dim dependencymodul_ As String = ""
                        ' Get Dependency folder of assembly
                        If InStr(strProgId, ".") > 0 Then
                            dependencymodul_ = clsStringUtil.NextString(strProgId, ".")
                        End If
                        m_PWCtrl = LoadObject(strackmodul_, strProgId, dependencymodul_, "IQuaneVelControl", "Window", src)
                    End If
                End If
            End If
        Else
            ' Es wird kein Control erzeugt, sondern bereits bestehendes Control wird verwendet.
            ' Beim erneuten Aufruf eines bestehenden Knotens wird ein bereits bestehendes
            ' Fenster benutzt. 
            If TypeOf src Is IQuaneVelProjectNode Then
                windowdisplaytype = QuaneVelEnumWindowDisplayTyp.ID_STANDARD
                ' Set supportdisplaytype to True 
                ' to avoid to client code errormessa for missing displaytypeinfo
                windowdisplaytypesupported = True
            End If
        End If
        If m_PWCtrl IsNot Nothing Then
            ' A control that fails InitializeControl is dropped, so the function returns False and
            ' the caller shows nothing.
            If InitializeControl(Me, m_PWCtrl, src, typ, typinfo) Then
                Dim projectnode1_ As IQuaneVelProjectNode
                Dim icon_ As Boolean = False
                Me.Controls.Add(m_PWCtrl)
                m_PWCtrlInitialized = True
                With DirectCast(m_PWCtrl, Control)
                    ' The StandardSizeChanged handler keeps the window following later size
                    ' changes of the control. DefaultMDISize is stored so OnVisibleChanged can
                    ' apply it again to a sizable modal window.
                    AddHandler m_PWCtrl.StandardSizeChanged, AddressOf QuaneVelControl_StandardSizeChanged
                    Me.DefaultMDISize = m_PWCtrl.StandardSize
                    Me.ClientSize = m_PWCtrl.StandardSize
                    .Top = 0
                    .Left = 0
                    ' Dock fill is set after the client size has been taken from StandardSize, so
                    ' the control then follows the window's client area.
                    .Dock = DockStyle.Fill

                    If TypeOf src Is IQuaneVelProjectNode Then
                        projectnode1_ = CType(src, IQuaneVelProjectNode)
                    Else
                        projectnode1_ = Nothing
                    End If
                    ' A node's own icon takes precedence. Both the caption and the online-state
                    ' events go to ProjectNode_Caption, and OnClosing removes all three handlers.
                    If projectnode1_ IsNot Nothing Then
                        '' Di. anzeigen des Geräte Icon
                        If projectnode1_.Icon IsNot Nothing Then
                            Me.Icon = projectnode1_.Icon
                            icon_ = True
                        End If
                        AddHandler projectnode1_.CaptionEvent, AddressOf Me.ProjectNode_Caption
                        AddHandler projectnode1_.IconEvent, AddressOf Me.ProjectNode_Icon
                        AddHandler projectnode1_.OnlineStateEvent, AddressOf Me.ProjectNode_Caption
                    End If
                    ' Da kein Icon vom ProjectNode
                    ' werden kann wird versucht das Icon vom
                    ' PWControl abzurufen falls es nicht unterstützt
                    ' wird kann kein Icon gesetzt werden durch den
                    ' Standart Application Icon
                    If icon_ = False Then
                        Dim information As IQuaneVelInfomation
                        If TypeOf m_PWCtrl Is IQuaneVelInfomation Then
                            information = CType(m_PWCtrl, IQuaneVelInfomation)
                        Else
                            information = Nothing
                        End If
                        If information IsNot Nothing Then
                            If information.Icon IsNot Nothing Then
                                Me.Icon = information.Icon
                            End If
                        End If
                    End If

                    ' Applies a language that Update recorded before the control existed.
                    If m_CurrentLanguageId <> 0 Then
                        m_PWCtrl.BeginSetLanguage(m_CurrentLanguageId, Nothing, Nothing)
                    End If
                End With
                result_ = True
            Else
                m_PWCtrl = Nothing
            End If
        End If
        Return (result_)
    End Function
#End Region

#Region " IPWLanguage "
    ''' <summary>
    ''' MainLanguage calls this after the registration in the constructor. It does nothing while the
    ''' form is disposing or when the LCID has not changed. The new LCID is still recorded when the
    ''' control is not ready yet.
    ''' </summary>
    Public Overloads Sub Update() Implements IPWLanguage.Update
        If Not Me.Disposing AndAlso m_CurrentLanguageId <> MainLanguage.SelectedLCID Then
            m_CurrentLanguageId = MainLanguage.SelectedLCID
            If m_PWCtrlInitialized AndAlso m_PWCtrl IsNot Nothing Then
                m_PWCtrl.BeginSetLanguage(MainLanguage.SelectedLCID, Nothing, Nothing)
            End If
        End If
    End Sub

    Public ReadOnly Property ID() As String Implements IPWLanguage.ID
        Get
            ' Uses the window's own descriptor Id, not the embedded control's Id, so each window
            ' is registered with the language manager under its own identity.
            Return DirectCast(Me, IQuaneVelDescriptor).Id
        End Get
    End Property

#End Region

#Region "IQuaneVelWindow"

    ' Description window (caption)
    Protected Overrides Sub GUIThreadSetCaption()

        ' m_Caption takes the text the base call leaves, so SetCaption can add the node prefix to
        ' it. Exceptions from SetCaption are swallowed, so a caption update never fails the
        ' caller.
        MyBase.GUIThreadSetCaption()
        m_Caption = Me.Text
        Try
            SetCaption()
        Catch ex As Exception
        End Try
    End Sub
    Protected Overrides Sub ShowWindow()
        ' A modal window blocks in ShowDialog here until it is closed, so its embedded UI is told
        ' about the show in OnShown, while the dialog is open. The embedded UI is told only if it
        ' implements IQuaneVelControl1.
        If m_ModalWindow Then
            Me.ShowDialog(MainForm)
        Else
            MyBase.ShowWindow()
        End If
        '' Inform embebed UI about show event
        Dim ctrl1_ As IQuaneVelControl1
        ctrl1_ = TryCast(m_PWCtrl, IQuaneVelControl1)
        If ctrl1_ IsNot Nothing AndAlso Not m_ModalWindow Then
            ctrl1_.BeginShow(Nothing, Nothing)
        End If
    End Sub

    'UiTyp
    Public Overrides ReadOnly Property UiTyp() As QuaneVelEnumUserinterfaceType
        Get
            Dim ux_ As IQuaneVelControl2
            ' A control implementing IQuaneVelControl2 reports its own type, overriding the type
            ' stored in the base.
            ux_ = TryCast(m_PWCtrl, IQuaneVelControl2)
            If ux_ Is Nothing Then
                Return (MyBase.UiTyp)
            Else
                Return (ux_.UiTyp)
            End If
        End Get
    End Property

    'UiTypInfo
    Public Overrides ReadOnly Property UiTypInfo() As String
        Get
            Dim ux_ As IQuaneVelControl2
            ' Follows the same rule as UiTyp: a control implementing IQuaneVelControl2 supplies
            ' its own type info.
            ux_ = TryCast(m_PWCtrl, IQuaneVelControl2)
            If ux_ Is Nothing Then
                Return (MyBase.UiTypInfo)
            Else
                Return (ux_.UiTypInfo)
            End If
        End Get
    End Property

#End Region

#Region " ProjectNode Events "

    ''' <summary>
    ''' Handles both the caption and the online-state events. When raised off the form's thread it
    ''' queues SetCaption with BeginInvoke and does not wait. Exceptions are shown through PWDebug
    ''' and not passed to the node.
    ''' </summary>
    Public Sub ProjectNode_Caption(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
        Try
            PWDebug.TraceIn()
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateSetCaption(AddressOf SetCaption))
            Else
                SetCaption()
            End If
            PWDebug.TraceOut()

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the form's current Icon, read on the calling thread, to SetIcon, not the node's icon.
    ''' The same marshalling and exception handling as the caption handler apply.
    ''' </summary>
    Public Sub ProjectNode_Icon(ByVal sender As Object, ByVal e As QuaneVelEventBaseArgs)
        Try
            PWDebug.TraceIn()
            If Me.InvokeRequired Then
                Me.BeginInvoke(New DelegateSetIcon(AddressOf SetIcon), Me.Icon)
            Else
                SetIcon(Me.Icon)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

#Region " Window Control Loading  "
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)

        MyBase.OnVisibleChanged(e)

        ' Runs only on the first visibility change. A sizable modal window gets DefaultMDISize
        ' applied again. For sources that are not project nodes it also restores the saved
        ' position under the control's Id, unless an IQuaneVelControl2 control turns
        ' RestoreModalWindowPosition off.
        If m_InitSize Then

            m_InitSize = False

            If (Me.Modal AndAlso FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable) Then

                Me.ClientSize = DefaultMDISize

                If Not (TypeOf Source Is IQuaneVelProjectNode) Then
                    Dim restoreModalWindowPosition As Boolean = True
                    If TypeOf m_PWCtrl Is IQuaneVelControl2 Then
                        restoreModalWindowPosition = CType(m_PWCtrl, IQuaneVelControl2).RestoreModalWindowPosition
                    End If
                    If restoreModalWindowPosition Then
                        WindowRestorePosition(Me, True, False, m_PWCtrl.Id, "")
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)

        ' The opener's async result is completed with this window's Id as soon as the handle
        ' exists, with completedSynchronously False; a handle created again (docking it into a
        ' tab page) leaves it as it is.
        If m_OpenWindowResult IsNot Nothing AndAlso Not m_OpenWindowResult.IsCompleted Then
            m_OpenWindowResult.SetAsCompleted(DirectCast(Me, IQuaneVelDescriptor).Id, False)
        End If
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Windows of project nodes set SynchronizedClose on the base class.
        If Source.ObjectTyp = QuaneVelEnumObjectTyp.ID_PWPROJECTNODE Then
            MyBase.SynchronizedClose = True
        End If

        ' The delegate's BeginInvoke runs the callback asynchronously, so OnLoad does not wait for
        ' the opener's handler.
        If m_WindowloadedCallback IsNot Nothing Then
            ' After fire the window loaded event initialize the control
            m_WindowloadedCallback.BeginInvoke(Me, New QuaneVelEventWindowArgs(m_Invokeid, Me), Nothing, Nothing)
        End If
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        ' Inform the embedded UI of a modal window about the show event (see ShowWindow).
        If m_ModalWindow AndAlso TypeOf m_PWCtrl Is IQuaneVelControl1 Then
            CType(m_PWCtrl, IQuaneVelControl1).BeginShow(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Runs only if the base did not cancel. A project-node control is unloaded through the
    ''' frmUnloadControl dialog, whose False result cancels the close and whose True result drops
    ''' m_PWCtrl. Other controls go through UnloadControl, where False also cancels. A window
    ''' without a control skips the unload.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnClosing(e)
        If Not (e.Cancel) Then
            Dim projectnode_ As IQuaneVelProjectNode = Nothing
            If Not (m_PWCtrl Is Nothing) Then
                If TypeOf Source Is IQuaneVelProjectNode Then
                    'Unload of Nodes will be managed through the frmUnloadControl form because of timing & delay problems
                    projectnode_ = DirectCast(Source, IQuaneVelProjectNode)
                    Dim result As Boolean
                    Using frm As New frmUnloadControl
                        result = frm.ShowDialog(m_PWCtrl, Me.Text)
                    End Using
                    If Not (result) Then
                        'Abbruch
                        e.Cancel = True
                    Else
                        m_PWCtrl = Nothing
                    End If
                Else
                    If Not (UnloadControl(m_PWCtrl)) Then
                        'Abbruch
                        e.Cancel = True
                    End If
                End If
            End If
            If Not (e.Cancel) Then
                If Not (projectnode_ Is Nothing) Then
                    RemoveHandler projectnode_.CaptionEvent, AddressOf Me.ProjectNode_Caption
                    RemoveHandler projectnode_.IconEvent, AddressOf Me.ProjectNode_Icon
                    RemoveHandler projectnode_.OnlineStateEvent, AddressOf Me.ProjectNode_Caption
                End If

                ' Saving uses the same conditions, Id key and opt-out as the restore in
                ' OnVisibleChanged, so a position is saved only where one would be restored.
                If Me.Modal AndAlso FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable AndAlso TypeOf Source IsNot IQuaneVelProjectNode Then
                    Dim restoreModalWindowPosition As Boolean = True
                    If TypeOf m_PWCtrl Is IQuaneVelControl2 Then
                        restoreModalWindowPosition = CType(m_PWCtrl, IQuaneVelControl2).RestoreModalWindowPosition
                    End If
                    If restoreModalWindowPosition Then
                        WindowSavePosition(Me, 0, m_PWCtrl.Id)
                    End If
                End If
            Else
                'cancel close process
                m_bIsClosed = False
            End If
        End If
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        ' Focusing the form sends focus on through OnGotFocus to the embedded control.
        MyBase.Focus()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        If m_PWCtrl IsNot Nothing Then
            CType(m_PWCtrl, Control).Focus()
        End If
    End Sub

#End Region

#Region " QuaneVelControl Event Métodos de los eventos "

    Private Sub QuaneVelControl_StandardSizeChanged(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventBaseArgs)
        ' Resizes only when the window is an MDI child or modal. For example, a new StandardSize
        ' of 400x300 sets DefaultMDISize and ClientSize to 400x300, and a parent that is a Form
        ' gets the same client size.
        If (Me.MDIChild IsNot Nothing) Or (Modal = True) Then
            Me.DefaultMDISize = m_PWCtrl.StandardSize
            Me.ClientSize = Me.DefaultMDISize
            If TypeOf Me.Parent Is Form Then
                CType(Parent, Form).ClientSize = Me.DefaultMDISize
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
