Imports System.ComponentModel
Imports PWUtil5
Imports PWUtil5.PWDebug
Imports PWUtil5.modUseCase
Imports Crownwood.DotNetMagic.Forms
Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports Crownwood.DotNetMagic.Common
Imports System.Resources
Imports System.Threading
Imports QuaneVel.PWUA
Imports QuaneVel.PWUA.clsPWUserProfile
Imports QuaneVel.PWUA.clsPWUserProfileCol
Imports QuaneVel.PWUA.modGlobalVariables
Imports PWLIB5Logic
Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.Common
Imports JALREFEN.Enumerations
Imports JALREFEN.Events
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports System.Drawing

#Disable Warning IDE0130 ' Namespace entspricht keiner Ordnerstruktur
Namespace QuaneVel
Partial Class frmMain
    Inherits PWUtil5.frmBaseForm
#Enable Warning IDE0130 ' Namespace entspricht keiner Ordnerstruktur

#Region "Private Member"

    ''' <summary>
    ''' VB bounds are inclusive, so (5) gives six entries, 0 to 5.
    ''' </summary>
    Private m_RecentFiles(5) As String
    Private m_ErrorTooltipStr As String = ""

    ''' <summary>
    ''' Six flags, indices 0 to 5.
    ''' </summary>
    Private m_UserRoleFlag(5) As Boolean

    Private m_ClickFromDeviceMenu As Boolean = False

    Private m_bLayoutIsLoading As Boolean = False
    Private m_TrackingProjNodeSuspended As Boolean = False
    Private m_bTabbedMDI As Boolean = True

    Private m_CurrentErrorIcon As Integer = 0
#End Region

    Private WithEvents m_MdiClient As MdiClient

    'most important for DNM-Controls
    Private WithEvents m_DockingManager As DockingManager
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade
#Disable Warning BC42105 ' Funktion hat keinen Wert für alle Codepfade

    ''' <summary>
    ''' Only builds the designer controls; the docking manager, delegates and collections set up by
    ''' the public constructor stay unset.
    ''' </summary>
    Private Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal cmdline As clsCmdLine, ByVal exclusiveaddinmode As Boolean, ByVal seamlessmode As Boolean, ByVal singleinstancemutexid As String)
        MyBase.New()
        Call AddDescriptorObject(Me)

        m_CmdLine = cmdline
        m_SingleInstanceMutexId = singleinstancemutexid

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Icon = clsResources.QuaneVelIcon
        Me.KeyPreview = True

        ' Uses the system menu font family and point size so the form follows the Windows setting.
        Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, FontStyle.Regular, GraphicsUnit.Point)


        ' Replaces the image the designer loaded from the form's resources. The picture box still
        ' stays hidden, because the designer set its Visible to False.
        Me.picBackground.Image = clsResources.QuaneVelSplash

        ' The flag is stored whatever its value. The seamless flag below depends on it.
        Me.m_ExclusiveAddinMode = exclusiveaddinmode
        ' Seamless mode is honoured only together with exclusive add-in mode; otherwise
        ' m_SeamlessMode is left unchanged.
        If Me.m_ExclusiveAddinMode Then
            If seamlessmode Then
                Me.m_SeamlessMode = True
            End If
        End If


        m_DockingStyle = VisualStyle.IDE
        ' This must run after InitializeComponent, because the inner and outer controls handed to
        ' the manager are still Nothing before the designer code creates them. The same IDE style
        ' is passed here and set on tabgrpMain by the designer.
        m_DockingManager = New DockingManager(Me, m_DockingStyle)
        ' The docking manager places docked content between the inner control (the tab groups) and
        ' the outer control, following the form's control order.
        m_DockingManager.InnerControl = Me.tabgrpMain
        m_DockingManager.OuterControl = Me.ToolStripPanelRight

        ' These collections, and m_ProgressCol below, are created here. Dispose sets them back to
        ' Nothing.
        m_WindowMenuListCol = New clsCollection
        m_ProfileListCol = New clsCollection

        ' Each delegate is built once and kept in a field. They come in add, activate and remove
        ' groups for progress, MDI children, tab pages and docking content, and each wraps the
        ' matching Int method.
        m_CreateProgressDelegate = New CreateProgressDelegate(AddressOf IntCreateProgress)
        m_RemoveProgressDelegate = New RemoveProgressDelegate(AddressOf IntRemoveProgress)
        m_UpdateProgressDelegate = New UpdateProgressDelegate(AddressOf IntUpdateProgress)

        m_AddMDIChildDelegate = New AddMDIChildDelegate(AddressOf IntAddMDIChild)
        m_ActivateMDIChildDelegate = New ActivateMDIChildDelegate(AddressOf IntActivateMDIChild)
        m_RemoveMDIChildDelegate = New RemoveMDIChildDelegate(AddressOf IntRemoveMDIChild)

        m_AddTabPageDelegate = New AddTabPageDelegate(AddressOf IntAddTabPage)
        m_ActivateTabPageDelegate = New ActivateTabPageDelegate(AddressOf IntActivateTabPage)
        m_RemoveTabPageDelegate = New RemoveTabPageDelegate(AddressOf IntRemoveTabPage)

        m_AddContentDelegate = New AddContentDelegate(AddressOf IntAddContent)
        m_ActivateContentDelegate = New ActivateContentDelegate(AddressOf IntActivateContent)
        m_RemoveContentDelegate = New RemoveContentDelegate(AddressOf IntRemoveContent)

        m_ProgressCol = New clsCollection

        ' The options UI id is looked up once, for the options form type, with an empty third
        ' argument, and cached for later use.
        m_PWUAOptionsUiClassString = GetUserInterfaceProgId(modGlobalVariables.PWUA, QuaneVelEnumUserinterfaceType.PW_FRM_OPTIONS, "")

        ' Records the thread that creates the form, which is the thread owning its window handle.
        m_Thread = Thread.CurrentThread

        ' Panels are listed in the order Top, Bottom, Left, Right.
        m_ToolstripPanelList.Add(Me.ToolStripPanelTop)
        m_ToolstripPanelList.Add(Me.ToolStripPanelBottom)
        m_ToolstripPanelList.Add(Me.ToolStripPanelLeft)
        m_ToolstripPanelList.Add(Me.ToolStripPanelRight)
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only an explicit dispose runs this branch, so the descriptor is removed and the
        ' components container is disposed just once, on that path.
        If Disposing Then
            ' Pairs with AddDescriptorObject in the public constructor.
            Call RemoveDescriptorObject(Me)

            ' The container owns ToolTip, timError, timStartup and the three image lists, because
            ' they were created with Me.components. Disposing it disposes all of them.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)

        ' These fields are cleared after the base dispose and also when Disposing is False.
        Me.m_CmdLine = Nothing
        Me.m_WindowMenuListCol = Nothing
        Me.m_ProfileListCol = Nothing
        Me.m_ProgressCol = Nothing

    End Sub

    ''' <summary>
    ''' The designer gives timError a 500 ms interval. Nothing in this file starts it.
    ''' </summary>
    Public WithEvents timError As System.Windows.Forms.Timer
    Public WithEvents ToolTip As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.stripStatus = New System.Windows.Forms.StatusStrip()
        Me.stiConnectState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stiChangedState = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stiError = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stiFile = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stiUserRole = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stiProgressArea = New System.Windows.Forms.ToolStripStatusLabel()
        Me.stripMenu = New System.Windows.Forms.MenuStrip()
        Me.timError = New System.Windows.Forms.Timer(Me.components)
        Me.imgStatusbar = New System.Windows.Forms.ImageList(Me.components)
        Me.imgConnectState = New System.Windows.Forms.ImageList(Me.components)
        Me.imgIcons16 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripPanelTop = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStripPanelBottom = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStripPanelLeft = New System.Windows.Forms.ToolStripPanel()
        Me.ToolStripPanelRight = New System.Windows.Forms.ToolStripPanel()
        Me.tabgrpMain = New Crownwood.DotNetMagic.Controls.TabbedGroups()
        Me.prgProgress = New System.Windows.Forms.ProgressBar()
        Me.timStartup = New System.Windows.Forms.Timer(Me.components)
        Me.picBackground = New System.Windows.Forms.PictureBox()
        Me.stripStatus.SuspendLayout()
        CType(Me.tabgrpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'stripStatus
        '
        Me.stripStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stiConnectState, Me.stiChangedState, Me.stiError, Me.stiFile, Me.stiUserRole, Me.stiProgressArea})
        Me.stripStatus.Location = New System.Drawing.Point(0, 388)
        Me.stripStatus.Name = "stripStatus"
        Me.stripStatus.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.stripStatus.ShowItemToolTips = True
        Me.stripStatus.Size = New System.Drawing.Size(728, 26)
        Me.stripStatus.TabIndex = 0
        '
        'stiConnectState
        '
        Me.stiConnectState.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stiConnectState.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stiConnectState.Image = CType(resources.GetObject("stiConnectState.Image"), System.Drawing.Image)
        Me.stiConnectState.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.stiConnectState.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiConnectState.Name = "stiConnectState"
        Me.stiConnectState.Padding = New System.Windows.Forms.Padding(1)
        Me.stiConnectState.Size = New System.Drawing.Size(30, 22)
        '
        'stiChangedState
        '
        Me.stiChangedState.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stiChangedState.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stiChangedState.Image = My.Resources.iconEmpty
        Me.stiChangedState.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.stiChangedState.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiChangedState.Name = "stiChangedState"
        Me.stiChangedState.Padding = New System.Windows.Forms.Padding(1)
        Me.stiChangedState.Size = New System.Drawing.Size(22, 22)
        '
        'stiError
        '
        Me.stiError.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stiError.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stiError.DoubleClickEnabled = True
        Me.stiError.Image = My.Resources.iconEmpty
        Me.stiError.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.stiError.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiError.Name = "stiError"
        Me.stiError.Padding = New System.Windows.Forms.Padding(1)
        Me.stiError.Size = New System.Drawing.Size(22, 22)
        '
        'stiFile
        '
        Me.stiFile.AutoSize = False
        Me.stiFile.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stiFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stiFile.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiFile.Name = "stiFile"
        Me.stiFile.Padding = New System.Windows.Forms.Padding(1)
        Me.stiFile.Size = New System.Drawing.Size(140, 22)
        Me.stiFile.Text = "NONE"
        '
        'stiUserRole
        '
        Me.stiUserRole.AutoSize = False
        Me.stiUserRole.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.stiUserRole.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stiUserRole.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiUserRole.Name = "stiUserRole"
        Me.stiUserRole.Padding = New System.Windows.Forms.Padding(1)
        Me.stiUserRole.Size = New System.Drawing.Size(140, 22)
        Me.stiUserRole.Text = "NONE"
        '
        'stiProgressArea
        '
        Me.stiProgressArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stiProgressArea.Margin = New System.Windows.Forms.Padding(1, 2, 1, 2)
        Me.stiProgressArea.Name = "stiProgressArea"
        Me.stiProgressArea.Padding = New System.Windows.Forms.Padding(1)
        Me.stiProgressArea.Size = New System.Drawing.Size(347, 22)
        Me.stiProgressArea.Spring = True
        Me.stiProgressArea.Text = "stiProgressArea"
        Me.stiProgressArea.Visible = False
        '
        'stripMenu
        '
        Me.stripMenu.Location = New System.Drawing.Point(0, 0)
        Me.stripMenu.Name = "stripMenu"
        Me.stripMenu.Size = New System.Drawing.Size(728, 24)
        Me.stripMenu.TabIndex = 0
        '
        'timError
        '
        Me.timError.Interval = 500
        '
        'imgStatusbar
        '
        Me.imgStatusbar.ImageStream = CType(resources.GetObject("imgStatusbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStatusbar.TransparentColor = System.Drawing.Color.Transparent
        Me.imgStatusbar.Images.SetKeyName(0, "iconEmpty.ico")
        Me.imgStatusbar.Images.SetKeyName(1, "errorInactive.ico")
        Me.imgStatusbar.Images.SetKeyName(2, "errorActive.ico")
        Me.imgStatusbar.Images.SetKeyName(3, "stateChanged.ico")
        '
        'imgConnectState
        '
        Me.imgConnectState.ImageStream = CType(resources.GetObject("imgConnectState.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgConnectState.TransparentColor = System.Drawing.Color.Transparent
        Me.imgConnectState.Images.SetKeyName(0, "stateConnected.ico")
        Me.imgConnectState.Images.SetKeyName(1, "stateDisconnected.ico")
        '
        'imgIcons16
        '
        Me.imgIcons16.ImageStream = CType(resources.GetObject("imgIcons16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgIcons16.TransparentColor = System.Drawing.Color.Transparent
        Me.imgIcons16.Images.SetKeyName(0, "")
        Me.imgIcons16.Images.SetKeyName(1, "")
        Me.imgIcons16.Images.SetKeyName(2, "")
        Me.imgIcons16.Images.SetKeyName(3, "")
        Me.imgIcons16.Images.SetKeyName(4, "")
        Me.imgIcons16.Images.SetKeyName(5, "")
        Me.imgIcons16.Images.SetKeyName(6, "")
        Me.imgIcons16.Images.SetKeyName(7, "")
        Me.imgIcons16.Images.SetKeyName(8, "")
        Me.imgIcons16.Images.SetKeyName(9, "")
        Me.imgIcons16.Images.SetKeyName(10, "")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_DELETEDEVICE, "")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_CONNECT, "")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_DISCONNECT, "")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_DIAGNOSISSCAN, "MONITOR.jpg")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_CANCELDIAGNOSISSCAN, "CancelDiagnosis.jpg")
        Me.imgIcons16.Images.SetKeyName(C_IMAGEINDEX_PROFILE, "profiles16.ico")
        '
        'ToolStripPanelTop
        '
        Me.ToolStripPanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripPanelTop.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripPanelTop.Name = "ToolStripPanelTop"
        Me.ToolStripPanelTop.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.ToolStripPanelTop.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolStripPanelTop.Size = New System.Drawing.Size(728, 0)
        '
        'ToolStripPanelBottom
        '
        Me.ToolStripPanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripPanelBottom.Location = New System.Drawing.Point(0, 388)
        Me.ToolStripPanelBottom.Name = "ToolStripPanelBottom"
        Me.ToolStripPanelBottom.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.ToolStripPanelBottom.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolStripPanelBottom.Size = New System.Drawing.Size(728, 0)
        '
        'ToolStripPanelLeft
        '
        Me.ToolStripPanelLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripPanelLeft.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripPanelLeft.Name = "ToolStripPanelLeft"
        Me.ToolStripPanelLeft.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ToolStripPanelLeft.RowMargin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripPanelLeft.Size = New System.Drawing.Size(0, 364)
        '
        'ToolStripPanelRight
        '
        Me.ToolStripPanelRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.ToolStripPanelRight.Location = New System.Drawing.Point(728, 24)
        Me.ToolStripPanelRight.Name = "ToolStripPanelRight"
        Me.ToolStripPanelRight.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.ToolStripPanelRight.RowMargin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.ToolStripPanelRight.Size = New System.Drawing.Size(0, 364)
        '
        'tabgrpMain
        '
        Me.tabgrpMain.AllowDrop = True
        Me.tabgrpMain.AtLeastOneLeaf = True
        Me.tabgrpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabgrpMain.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None
        Me.tabgrpMain.Location = New System.Drawing.Point(0, 24)
        Me.tabgrpMain.Name = "tabgrpMain"
        Me.tabgrpMain.ProminentLeaf = Nothing
        Me.tabgrpMain.ResizeBarColor = System.Drawing.SystemColors.Control
        Me.tabgrpMain.SaveControls = False
        Me.tabgrpMain.Size = New System.Drawing.Size(728, 364)
        Me.tabgrpMain.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE
        Me.tabgrpMain.TabIndex = 18
        '
        'prgProgress
        '
        Me.prgProgress.Location = New System.Drawing.Point(370, 391)
        Me.prgProgress.Name = "prgProgress"
        Me.prgProgress.Size = New System.Drawing.Size(328, 23)
        Me.prgProgress.TabIndex = 36
        Me.prgProgress.Visible = False
        '
        'timStartup
        '
        Me.timStartup.Interval = 1
        '
        'picBackground
        '
        Me.picBackground.BackColor = System.Drawing.Color.Transparent
        Me.picBackground.Image = CType(resources.GetObject("picBackground.Image"), System.Drawing.Image)
        Me.picBackground.Location = New System.Drawing.Point(256, 128)
        Me.picBackground.Name = "picBackground"
        Me.picBackground.Size = New System.Drawing.Size(216, 158)
        Me.picBackground.TabIndex = 42
        Me.picBackground.TabStop = False
        Me.picBackground.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(728, 414)
        Me.Controls.Add(Me.picBackground)
        Me.Controls.Add(Me.prgProgress)
        Me.Controls.Add(Me.tabgrpMain)
        Me.Controls.Add(Me.ToolStripPanelRight)
        Me.Controls.Add(Me.ToolStripPanelLeft)
        Me.Controls.Add(Me.ToolStripPanelBottom)
        Me.Controls.Add(Me.ToolStripPanelTop)
        Me.Controls.Add(Me.stripMenu)
        Me.Controls.Add(Me.stripStatus)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Location = New System.Drawing.Point(169, 121)
        Me.MainMenuStrip = Me.stripMenu
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "QuaneVel"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.stripStatus.ResumeLayout(False)
        Me.stripStatus.PerformLayout()
        CType(Me.tabgrpMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Switches the open frmPWStdForm windows between the tabbed and classic MDI views. Layout
    ''' capture, detaching, flipping TabbedMDI, layout restore and reattaching must happen in that
    ''' order. The wait cursor and LayoutIsLoading cover the whole switch.
    ''' </summary>
    Private Sub SetClassicView(ByVal classicview As Boolean)
        Try
            PWDebug.TraceIn()

            Dim frm As frmPWStdForm
            Dim i As Integer
            Dim formCol As Microsoft.VisualBasic.Collection
            Dim windowCol As ReadOnlyCollection(Of IQuaneVelWindow) = modGlobalVariables.PWPO.WindowCollection

            ' The menu check is set before the comparison, so the menu shows the requested view
            ' even when the method leaves early.
            mnClassicMDI.Checked = classicview
            ' Switches all open standard device windows between tabbed and classic MDI: True
            ' selects classic, False selects tabbed. Does nothing if the requested view is already
            ' active.
            If mnClassicMDI.Checked Xor TabbedMDI Then
                ' Example: classicview True with TabbedMDI False gives True Xor False = True, so
                ' the method exits. classicview True with TabbedMDI True gives False, so the
                ' switch goes ahead.
                Exit Sub
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' The flag stays True while windows are detached and reattached. It is reset only on
            ' the normal path further down.
            LayoutIsLoading = True

            ' Layout is captured while the windows are still attached in the old view, before any
            ' of them is detached.
            modGlobalVariables.ProfileCol.CaptureMDILayout()

            ' Holds exactly the forms detached below, so the reattach loop touches only those
            ' forms and no others.
            formCol = New Microsoft.VisualBasic.Collection

            ' TabbedMDI still holds the old view here, so only windows attached in that old style
            ' are detached; windows in any other style stay as they are.
            If TabbedMDI Then
                For Each window As IQuaneVelWindow In windowCol
                    ' Only frmPWStdForm windows take part. Any other IQuaneVelWindow in the
                    ' collection is skipped by both loops.
                    If TypeOf window Is frmPWStdForm Then
                        frm = CType(window, frmPWStdForm)
                        If frm.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsTabbedMDI Then
                            ' The form is detached from its tab page before it is collected. It is
                            ' reattached in the new style after the layout restore.
                            frm.DetachFromTabPage()
                            formCol.Add(frm)
                        End If
                    End If
                Next
            Else
                For Each window As IQuaneVelWindow In windowCol
                    If TypeOf window Is frmPWStdForm Then
                        frm = CType(window, frmPWStdForm)
                        If frm.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsClassicMDI Then
                            ' This is the classic-to-tabbed direction: the form leaves the MDI
                            ' child state here and is attached to a tab page further down.
                            frm.DetachFromMDIChild()
                            formCol.Add(frm)
                        End If
                    End If
                Next
            End If

            ' Must come after the detach loop and before the reattach loop, because both branches
            ' test TabbedMDI to decide the direction.
            TabbedMDI = Not mnClassicMDI.Checked

            ' Restored under the new view but before the windows are reattached.
            modGlobalVariables.ProfileCol.RestoreMDILayout()

            If TabbedMDI Then
                ' Microsoft.VisualBasic.Collection is 1-based, so indices run from 1 to Count.
                For i = 1 To formCol.Count
                    ' Collection items come back as Object, so each one is cast back to
                    ' frmPWStdForm before it is attached.
                    frm = CType(formCol(i), frmPWStdForm)
                    frm.AttachToTabPage()
                Next
            Else
                For i = 1 To formCol.Count
                    frm = CType(formCol(i), frmPWStdForm)
                    frm.AttachToMDIChild()
                Next
            End If

            formCol = Nothing

            ' Cleared only after every collected form has been reattached.
            LayoutIsLoading = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' Pairs with TraceIn. On the exception path the catch block resets only the cursor and
            ' shows the exception, so this call and the LayoutIsLoading reset are skipped there.
            PWDebug.TraceOut(Nothing)
        Catch ex As System.Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ' The exception is shown rather than rethrown, so a caller cannot tell that the switch
            ' stopped partway.
            PWDebug.ShowException(ex)
        End Try
    End Sub
End Class
End Namespace
