' Hosts the project-type add-in controls inside one window. The constructor loads every project
' add-in from ADDINCol. When there are two or more, each initialized control gets its own tab
' page; otherwise the control is docked straight into panelData. Loaded controls and their add-ins
' are kept in two collections filled in the same order, which SetLanguage walks to pass on the
' selected language and to title the tabs. The form registers with MainLanguage, so Update, and
' also the first visibility change, re-run SetLanguage. Focus is passed on to the active add-in
' control.
Imports PWUtil5
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations

Namespace QuaneVel
Friend Class frmProject

    Inherits frmPWStdForm
    Implements IPWLanguage
    Friend Overrides ReadOnly Property ControlId() As String
        Get
            Return "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}"
        End Get
    End Property

    ''' <summary>
    ''' Holds only controls that both loaded and initialized. It is a VB Collection, so it is read
    ''' from index 1.
    ''' </summary>
    Private m_CtrlCol As Collection
    ''' <summary>
    ''' Filled alongside m_CtrlCol, so the same index gives a control's add-in.
    ''' </summary>
    Private m_AddinCol As clsCollection
    Private m_Language As clsControlLanguageHelper

    '-----------------------------------------------------------------------------
    'Job: Fills floating or visible Toolbar with Selected MainLanguageID
    'Return value: none
    'Argument: none
    Private Sub SetLanguage()
        Dim objDescriptor As IQuaneVelAddinKernel
        Dim objCtrl As IQuaneVelControl
        Dim AddinName As String
        Dim idx As Integer
        Dim ucnt As Integer

        ucnt = m_CtrlCol.Count
        idx = 1
        Do While idx <= ucnt
            objCtrl = CType(m_CtrlCol.Item(idx), IQuaneVelControl)
            'Setzt Namen der PI-Komponente
            objCtrl.BeginSetLanguage(MainLanguage.SelectedLCID, Nothing, Nothing)

            ' A single control sits directly in panelData, so there are no tabs to title.
            If m_CtrlCol.Count > 1 Then

                objDescriptor = m_AddinCol.Item(idx)
                ' Title fallback: the control's Name, then the descriptor's Name, then the
                ' descriptor's type name. The name "PW Object" counts as no name at each step.
                AddinName = ""
                If TypeOf objCtrl Is IQuaneVelInfomation Then
                    AddinName = CType(objCtrl, IQuaneVelInfomation).Name
                    If AddinName = "PW Object" Then AddinName = ""

                End If
                If AddinName = "" Then
                    If TypeOf objDescriptor Is IQuaneVelInfomation Then
                        AddinName = CType(objDescriptor, IQuaneVelInfomation).Name
                        If AddinName = "PW Object" Then AddinName = ""
                    End If
                    If AddinName = "" Then AddinName = TypeName(objDescriptor)
                End If
                ' Tab pages were added in the same order as m_CtrlCol. The 1-based item idx
                ' therefore maps to the 0-based page idx-1; for example, the second control (idx
                ' 2) titles TabPages(1).
                tabData.TabPages(idx - 1).Text = AddinName
            End If
            idx = idx + 1
        Loop
        'Setzt Namen in Toolbar
        m_Language.Update()
    End Sub

    '-----------------------------------------------------------------------------
    'Job: Loads all used AddIn's
    'Return value: none
    'Argument: none
    Private Sub LoadAddins()
        Dim objAddin As IQuaneVelAddinKernel
        Dim objQuaneVelCtrl As IQuaneVelControl
        Dim idx As Long
        Dim ctrl As Control
        Dim TabPage As TabPage
        Dim cnt As Integer
        Dim TimeFlag As New clsTimeMeasure

        PWDebug.TraceIn()
        ' The first pass only counts project add-ins, so the layout (tabs or not) is decided
        ' before any control is loaded.
        For idx = 0 To ADDINCol.Count - 1
            objAddin = ADDINCol(CInt(idx)).Addin
            If objAddin.AddinTyp = JALREFEN.Enumerations.QuaneVelEnumAddinTyp.ID_ADDIN_PROJECT Then cnt = cnt + 1
        Next
        ' The TabControl exists only when two or more project add-ins are present.
        If cnt > 1 Then
            tabData = New System.Windows.Forms.TabControl
            tabData.Dock = System.Windows.Forms.DockStyle.Fill
            tabData.Location = New System.Drawing.Point(0, 0)
            tabData.Name = "tabData"
            tabData.SelectedIndex = 0
            tabData.Size = New System.Drawing.Size(112, 112)
            tabData.TabIndex = 0
            Me.panelData.Controls.Add(Me.tabData)

        End If
        m_CtrlCol = New Collection
        m_AddinCol = New clsCollection
        For idx = 0 To ADDINCol.Count - 1
            objAddin = ADDINCol(CInt(idx)).Addin
            If objAddin.AddinTyp = JALREFEN.Enumerations.QuaneVelEnumAddinTyp.ID_ADDIN_PROJECT Then
                objQuaneVelCtrl = LoadObjectControl(objAddin, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "")
                If Not objQuaneVelCtrl Is Nothing Then
                    ' An add-in whose control is Nothing, or whose initialization returns False,
                    ' is skipped and does not enter either collection.
                    If InitializeControl(Me, objQuaneVelCtrl, objAddin, QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW, "") Then
                        m_CtrlCol.Add(objQuaneVelCtrl)
                        m_AddinCol.Add(objAddin)
                        ctrl = objQuaneVelCtrl
                        If cnt > 1 Then

                            TabPage = New System.Windows.Forms.TabPage()

                            'Set up tabPage1
                            TabPage.Location = New System.Drawing.Point(4, 22)
                            ' idx is the position in ADDINCol, so page names may skip numbers. Str
                            ' puts a leading space before positive numbers and Trim removes it;
                            ' for example, 3 gives "tabPage3".
                            TabPage.Name = "tabPage" & Trim(Str(idx))
                            TabPage.Size = New System.Drawing.Size(112, 112)
                            TabPage.TabIndex = CInt(idx)
                            TabPage.Tag = "NOLANG"
                            Me.tabData.Controls.Add(TabPage)
                            TabPage.Controls.Add(ctrl)
                        Else
                            Me.panelData.Controls.Add(ctrl)
                        End If

                        ' Each control fills its tab page or the panel.
                        ctrl.Dock = System.Windows.Forms.DockStyle.Fill
                    End If
                End If
            End If
        Next idx
        PWDebug.TraceOut(TimeFlag)
    End Sub

    '-----------------------------------------------------------------------------
    'Job: Terminate all used AddIn's
    'Return value: none
    'Argument: none
    Private Sub TerminateAddins()
        Dim idx As Long
        ' Calls BeginUnload on each loaded control, starting at 1 to match the Collection's
        ' indexing.
        For idx = 1 To m_CtrlCol.Count
            CType(m_CtrlCol.Item(idx), IQuaneVelControl).BeginUnload(Nothing, Nothing)
        Next idx
    End Sub
    ''' <summary>
    ''' Makes the visibility handler apply the language once.
    ''' </summary>
    Private m_Show As Boolean = True

    '-----------------------------------------------------------------------------
    'Job: Constructor to create and init new window
    'Return value: none
    'Argument: none
    Public Sub New(ByVal id As String, ByVal src As IQuaneVelDescriptor, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As String)
        ' LoadAddins must run before the language helper is created and the form registers with
        ' MainLanguage. Update calls SetLanguage, which needs m_CtrlCol and the tabs to exist.
        MyBase.New(id, True, True, src, typ, typinfo)

        InitializeComponent()

        Me.Font = New System.Drawing.Font(System.Windows.Forms.SystemInformation.MenuFont, System.Drawing.FontStyle.Regular)

        LoadAddins()
        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Me.ToolTip)
        MainLanguage.Add(Me)

    End Sub

    Sub Update() Implements PWUtil5.IPWLanguage.Update
        ' Skips language updates while the form is being disposed.
        If Not Me.Disposing Then
            SetLanguage()
        End If
    End Sub

    '-----------------------------------------------------------------------------
    'Functin: IQuaneVelDescriptor.ID 
    'Job: Returns the ID of the Object (unique over all)
    'Return value: ID of Object
    Public ReadOnly Property ID() As String Implements IPWLanguage.ID
        Get
            ' Forwards to the Id this form exposes through IQuaneVelDescriptor.
            Return CType(Me, IQuaneVelDescriptor).Id
        End Get
    End Property

#Region " Events "
    Private Sub frmProject_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Applies the language only on the first visibility change, once the controls and tabs are
        ' in place.
        If m_Show Then
            m_Show = False
            SetLanguage()
        End If
    End Sub

    Private Sub frmProject_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If m_CtrlCol.Count > 1 Then
            If Not tabData Is Nothing Then
                If Not tabData.SelectedTab Is Nothing Then
                    ' Each tab page holds exactly one add-in control, so Controls(0) is that
                    ' control.
                    tabData.SelectedTab.Controls(0).Focus()
                End If
            End If
        ElseIf m_CtrlCol.Count = 1 Then
            ' With a single control, the only collection item is focused directly.
            CType(m_CtrlCol.Item(1), Control).Focus()
        End If

    End Sub
#End Region
End Class
End Namespace
