' Hosts every catalogue-type add-in control inside this form, in one tab page each when more than
' one catalogue add-in is registered, or docked straight into pnlData when there is only one.
' LoadAddins fills m_CtrlCol and m_AddinCol in step, so the same 1-based index refers to one
' add-in's control and kernel in both; SetLanguage, TerminateAddins and the focus handler rely on
' that pairing. Selection-change events raised by SOLRIREL are handed to the UI thread with
' BeginInvoke, where SetButtonState enables Info and Add. The role flags set in OnLoad also gate
' the Add and database-initialise buttons.
Imports PWUtil5
Imports PWUtil5.PWDebug
Imports PWUtil5.AsyncActionHelper
Imports JALREFEN.Classes
Imports JALREFEN.Interfaces
Imports JALREFEN.Events
Imports JALREFEN.EventArgs
Imports JALREFEN.Enumerations
Imports PWUtil5.clsGuid
Imports JALREFEN.Helper
Imports JALREFEN.singletons
Imports PWUtil5.ButtonLibrary

Namespace QuaneVel
Friend Class frmDeviceCatalogue
    Implements IPWLanguage

    ''' <summary>
    ''' Initialised add-in controls, 1-based; item n belongs to item n of m_AddinCol.
    ''' </summary>
    Private m_CtrlCol As clsCollection
    Private m_AddinCol As clsCollection
    Friend WithEvents tabData As TabControl
    ''' <summary>
    ''' Entry k becomes True in OnLoad when UserRole is at least k+1, for k = 0 to 4; only entry 3
    ''' (role 4 or higher) is read here.
    ''' </summary>
    Private m_UserFlags(5) As Boolean
    Private m_Language As clsControlLanguageHelper

    ''' <summary>
    ''' Tab captions fall back in order: the control's Name, then the add-in kernel's Name, then the
    ''' kernel's type name, with "PW Object" counted as no name. For example, a control named "PW
    ''' Object" and a kernel named "Devices" give the tab "Devices".
    ''' </summary>
    Private Sub SetLanguage()
        Dim objText As String
        Dim objCtrl As IQuaneVelControl
        Dim objAddin As IQuaneVelAddinKernel
        Dim intZ As Integer
        Dim intCount As Integer

        intCount = m_CtrlCol.Count
        For intZ = 1 To intCount
            objCtrl = CType(m_CtrlCol.Item(intZ), IQuaneVelControl)
            objCtrl.BeginSetLanguage(MainLanguage.SelectedLCID, Nothing, Nothing)

            ' Captions are only set when several controls are loaded; in single-control mode there
            ' are no tab pages to label.
            If m_CtrlCol.Count > 1 Then
                objAddin = CType(m_AddinCol.Item(intZ), IQuaneVelAddinKernel)

                objText = ""
                If TypeOf (objCtrl) Is IQuaneVelInfomation Then
                    objText = CType(objCtrl, IQuaneVelInfomation).Name
                    If objText = "PW Object" Then objText = ""
                End If

                If objText = "" Then
                    If TypeOf (objAddin) Is IQuaneVelInfomation Then
                        objText = CType(objAddin, IQuaneVelInfomation).Name
                        If objText = "PW Object" Then objText = ""
                    End If
                End If

                If objText = "" Then objText = TypeName(objAddin)
                ' Tab pages are 0-based while the collections are 1-based; pages exist only for
                ' accepted controls, so page intZ-1 belongs to control intZ.
                tabData.TabPages(intZ - 1).Text = objText
            End If
        Next

        m_Language.Update()

    End Sub

    ''' <summary>
    ''' A first pass counts catalogue add-ins to choose the layout before any control is created,
    ''' and a second pass loads and places each one.
    ''' </summary>
    Private Sub LoadAddins()
        Dim objCount As Integer
        Dim objAddin As IQuaneVelAddinKernel
        Dim objCtrl As IQuaneVelControl
        Dim objPage As TabPage
        Dim objControl As Control
        Dim lngZ As Long

        objCount = 0
        For Each objWrapper As clsAddinWrapper In ADDINCol
            objAddin = objWrapper.Addin
            If objAddin.AddinTyp = QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE Then objCount += 1
        Next

        ' At least two catalogue add-ins are needed for a TabControl; with zero or one, controls
        ' go directly into pnlData.
        If objCount > 1 Then

            Me.tabData = New System.Windows.Forms.TabControl()

            Me.tabData.Location = New System.Drawing.Point(0, 0)
            Me.tabData.Name = "tabData"
            Me.tabData.SelectedIndex = 0
            Me.tabData.TabIndex = 0
            Me.tabData.Dock = DockStyle.Fill

            'set up control
            pnlData.Controls.Add(Me.tabData)

        End If

        m_CtrlCol = New clsCollection
        m_AddinCol = New clsCollection

        For lngZ = 0 To ADDINCol.Count - 1
            objAddin = ADDINCol(CInt(lngZ)).Addin
            If objAddin.AddinTyp = QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE Then

                objCtrl = CType(LoadObjectControl(objAddin, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, ""), IQuaneVelControl)

                If Not objCtrl Is Nothing Then
                    ' A Nothing result from BeginInitialise rejects the control: it is neither
                    ' stored nor shown, so the two collections and the tab pages stay aligned.
                    If objCtrl.BeginInitialise(Me, _
                                               objAddin, _
                                               QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, _
                                               "", Nothing, Nothing) Is Nothing = False Then

                        m_CtrlCol.Add(objCtrl)
                        m_AddinCol.Add(objAddin)

                        objControl = CType(objCtrl, Control)

                        If objCount > 1 Then

                            objPage = New TabPage
                            objPage.Location = New System.Drawing.Point(4, 22)
                            ' The page name uses the ADDINCol index, so names can skip numbers,
                            ' e.g. tabPage0 and tabPage2 when add-in 1 is not a catalogue. Str$
                            ' prefixes a space for positive numbers, which Trim$ strips.
                            objPage.Name = "tabPage" & Trim$(Str$(lngZ))
                            objPage.Size = New System.Drawing.Size(112, 112)
                            objPage.TabIndex = CInt(lngZ)
                            ' The visible tab text is not set here; SetLanguage writes it from the
                            ' add-in names.
                            objPage.Tag = "NOLANG"
                            tabData.Controls.Add(objPage)

                            objPage.Controls.Add(objControl)

                        Else

                            pnlData.Controls.Add(objControl)

                        End If

                        objControl.Dock = DockStyle.Fill


                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Each control's unload is started and, when an IAsyncResult comes back, waited for with
    ''' EndUnload before the next control is handled, so unloads run one after another.
    ''' </summary>
    Private Sub TerminateAddins()
        Dim lngZ As Long
        Dim objCtrl As IQuaneVelControl
        Dim objAsync As System.IAsyncResult = Nothing
        For lngZ = 1 To m_CtrlCol.Count
            objCtrl = CType(m_CtrlCol.Item(lngZ), IQuaneVelControl)
            objAsync = objCtrl.BeginUnload(Nothing, Nothing)
            If Not objAsync Is Nothing Then
                objCtrl.EndUnload(objAsync)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets selection events queue SetButtonState onto the form's UI thread.
    ''' </summary>
    Private Delegate Sub SetButtonStateDelegate()
    ''' <summary>
    ''' Info is enabled when a properties window is registered for the selected node. Add is
    ''' disabled without a catalogue node. With no project node, Add is enabled only if the node
    ''' requires no protocols. With a project node, Add needs one required protocol whose Id matches
    ''' a protocol supported by the project's catalogue object; e.g. required {A, B} and supported
    ''' {B} match on B.
    ''' </summary>
    Private Sub SetButtonState()
        Try
            Dim objWinType As QuaneVelEnumWindowDisplayTyp
            Dim objCtrlNode As IQuaneVelCatalogueNode
            Dim objProjNode As IQuaneVelProjectNode
            Dim objDevBO As IQuaneVelCatalogueNode
            Dim bolEnable As Boolean
            Dim objReqProtocol As QuaneVelProtocol

            TraceIn()

            ' Rechecked because a queued BeginInvoke call can run after the form has been
            ' disposed.
            If IsDisposed = False Then

                ' The update-manager selection is used only when no ordinary catalogue node is
                ' selected; btAdd_Click and btInfo_Click apply the same fallback.
                objCtrlNode = SOLRIREL.SelectedCatalogueNode
                If objCtrlNode Is Nothing Then
                    objCtrlNode = SOLRIREL.SelectedUpdateManagerCatalogueNode
                End If

                objProjNode = SOLRIREL.SelectedProjectNode

                'set info button state
                bolEnable = GetUserInterfaceProgId(objCtrlNode, QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "", objWinType, False) <> ""
                btInfo.Enabled = bolEnable

                'set add button state
                bolEnable = True
                If objCtrlNode Is Nothing Then
                    bolEnable = False
                ElseIf objProjNode Is Nothing Then
                    'control mode
                    If objCtrlNode.RequiredProtocols.Count > 0 Then bolEnable = False
                Else
                    ' Starts disabled, so a node with no required protocols cannot be added to a
                    ' project.
                    bolEnable = False
                    objDevBO = objProjNode.CatalogueObject
                    If Not objDevBO Is Nothing Then
                        For Each objReqProtocol In objCtrlNode.RequiredProtocols
                            For Each objComProtocol As QuaneVelProtocol In objDevBO.SupportedProtocols
                                If objReqProtocol.Id = objComProtocol.Id Then
                                    bolEnable = True
                                    Exit For
                                End If
                            Next
                            If bolEnable Then Exit For
                        Next
                    End If
                End If
                ' Even a valid pairing stays disabled below user role 4.
                btAdd.Enabled = bolEnable And m_UserFlags(3)

            End If

            TraceOut()
        Catch ex As Exception
            ShowException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' LoadAddins runs before language registration because SetLanguage reads the collections and
    ''' tabData that it builds.
    ''' </summary>
    Public Sub New(ByVal id As String, ByVal src As IQuaneVelDescriptor, ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String)
        MyBase.New(id, True, True, src, typ, typinfo)

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'change font
        Font = New Font(SystemInformation.MenuFont, FontStyle.Regular)

        'load all addins
        LoadAddins()

        ' Both catalogue selection sources share one handler, since SetButtonState checks both.
        AddHandler SOLRIREL.SetSelectedUpdateManagerCatalogueNodeEvent, AddressOf Event_SetSelectedCatalogueNode
        AddHandler SOLRIREL.SetSelectedCatalogueNodeEvent, AddressOf Event_SetSelectedCatalogueNode
        AddHandler SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Event_SetSelectedProjectNode

        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        ' Once registered, the language manager can call Update, which runs SetLanguage.
        MainLanguage.Add(Me)

    End Sub

    Public Shadows Sub Update() Implements IPWLanguage.Update

        ' Skips relabelling while the form is being torn down.
        If Disposing = False Then
            SetLanguage()
        End If

    End Sub

    Public Shadows ReadOnly Property ID() As String Implements IPWLanguage.ID
        Get
            ID = DirectCast(Me, IQuaneVelDescriptor).Id
        End Get
    End Property

    Public Sub Event_SetSelectedCatalogueNode(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionCatalogueNodeArgs)

        Try

            TraceIn()

            ' BeginInvoke needs a window handle, so events raised before the handle exists are
            ' dropped; OnLoad computes the initial button state itself.
            If IsDisposed = False And IsHandleCreated Then
                BeginInvoke(New SetButtonStateDelegate(AddressOf SetButtonState))
            End If

            TraceOut()
        Catch ex As System.Exception
            ShowException(ex)

        End Try

    End Sub

    Public Sub Event_SetSelectedProjectNode(ByVal sender As Object, ByVal e As JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs)

        Try

            TraceIn()

            If IsDisposed = False And IsHandleCreated Then
                BeginInvoke(New SetButtonStateDelegate(AddressOf SetButtonState))
            End If

            TraceOut()
        Catch ex As System.Exception
            ShowException(ex)

        End Try

    End Sub

    Friend Overrides ReadOnly Property ControlId() As String
        Get
            Return "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}"
        End Get
    End Property


    ''' <summary>
    ''' Adds the selected catalogue node, or the update-manager node as fallback, to the selected
    ''' project node under a fresh id from GetGuid.
    ''' </summary>
    Public Sub btAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btAdd.Click

        Try

            TraceIn()

            Dim objCatNode As IQuaneVelCatalogueNode

            objCatNode = SOLRIREL.SelectedCatalogueNode

            If objCatNode Is Nothing Then
                objCatNode = SOLRIREL.SelectedUpdateManagerCatalogueNode
            End If

            PWPO.Action.ProjectAddCatalogueNode(GetGuid(False), SOLRIREL.SelectedProjectNode, objCatNode)

            TraceOut()
        Catch ex As System.Exception
            ShowException(ex)

        End Try

    End Sub

    Private Sub btInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btInfo.Click

        Try

            TraceIn()

            Dim objNode As IQuaneVelCatalogueNode

            objNode = SOLRIREL.SelectedCatalogueNode
            If objNode Is Nothing Then objNode = SOLRIREL.SelectedUpdateManagerCatalogueNode

            ' Without a selected node no properties window is opened.
            If Not objNode Is Nothing Then
                ShowModalWindow(PWPOUiKernel, objNode, QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "", Nothing)
            End If

            TraceOut()
        Catch ex As System.Exception
            ShowException(ex)

        End Try

    End Sub

    Private Sub btInitializeDeviceDatabase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btInitializeDeviceDatabase.Click

        Try

            TraceIn()

            ' The scan starts only on a Yes answer; it is begun asynchronously and this handler
            ' does not wait for it.
            If ShowMessage(MSG_INIT_DEVICECATALOG, _
                JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_YESNO, 0L, "") = JALREFEN.Enumerations.QuaneVelEnumMessageReturn.ID_MSGRC_YES Then

                SOLRIRELAction.BeginScanDeviceCatalogue(GetGuid(False), Nothing, Nothing)

            End If

            TraceOut()
        Catch ex As System.Exception
            ShowException(ex)

        End Try

    End Sub

    ''' <summary>
    ''' Flags are filled before SetButtonState so btAdd already sees the role; e.g. UserRole 4 sets
    ''' entries 0 to 3, enabling database initialise. SetButtonState is called directly because
    ''' OnLoad already runs on the UI thread.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        'update designer
        m_UserFlags(0) = SOLRIREL.UserRole >= 1
        m_UserFlags(1) = SOLRIREL.UserRole >= 2
        m_UserFlags(2) = SOLRIREL.UserRole >= 3
        m_UserFlags(3) = SOLRIREL.UserRole >= 4
        m_UserFlags(4) = SOLRIREL.UserRole >= 5

        btInitializeDeviceDatabase.Enabled = m_UserFlags(3)
        SetButtonState()

        MyBase.OnLoad(e)

    End Sub

    Private Sub frmDeviceCatalogue_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

        ' In tab mode the first child of the selected page is the add-in control placed there by
        ' LoadAddins; with exactly one control it is focused directly, and with none nothing
        ' happens.
        If m_CtrlCol.Count > 1 Then
            If Not tabData Is Nothing Then
                If Not tabData.SelectedTab Is Nothing Then
                    tabData.SelectedTab.Controls(0).Focus()
                End If
            End If
        ElseIf m_CtrlCol.Count = 1 Then
            'ctrl mode
            CType(m_CtrlCol.Item(1), Control).Focus()
        End If

    End Sub

End Class
End Namespace
