' Builds and handles the Extras, Window and Help menus of the main form, and passes device, plant
' and project menu clicks to shared handlers for the selected project node. Many handlers wrap
' their work in trace-in and trace-out calls and send any exception to the debug display, so a
' failing command stays inside its event. The diagnosis scan runs across three members: the menu
' click opens a modal progress dialog, each per-node update event turns a running counter into a
' percentage, and the final update event unhooks both handlers, removes the progress display and
' resets the counter and node list. The Window menu list is rebuilt from the open-window
' collection each time its drop-down opens, and each list entry keeps its window id in Tag so a
' click can look the window up again.
Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports PWUtil5
Imports Crownwood.DotNetMagic.Menus
Imports Crownwood.DotNetMagic.Common
Imports Crownwood.DotNetMagic.Controls
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Threading.Thread
Imports System.Collections.ObjectModel
Imports PWUtil5.clsUtility
Imports System.Runtime.InteropServices

Namespace QuaneVel
Partial Friend Class frmMain
    Inherits frmBaseForm
    Implements JALREFEN.Interfaces.IQuaneVelDescriptor
    Implements JALREFEN.Interfaces.IQuaneVelWindow
    Implements IPWLanguage


    ''' <summary>
    ''' The edit, upload and download handlers differ only in the action id and the flag passed to
    ''' HandleDeviceMenu, and all three act on the currently selected project node.
    ''' </summary>
    Private Sub mnDeviceEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            HandleDeviceMenu(ID_EDITDEVICE, SOLRIREL.SelectedProjectNode, False)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnDeviceUpload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            HandleDeviceMenu(ID_READDEVICE, SOLRIREL.SelectedProjectNode, False)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnDeviceDownload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            ' The download action is the only one of the three that passes True as the third
            ' argument.
            HandleDeviceMenu(ID_WRITEDEVICE, SOLRIREL.SelectedProjectNode, True)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The action comes from the clicked item's Tag. The target is m_CurPlantMenuNode rather than
    ''' the selected project node, so that field must already point at the intended plant node when
    ''' the plant menu is clicked.
    ''' </summary>
    Private Sub mnPlant_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim mnu As System.Windows.Forms.ToolStripMenuItem
        Try
            PWDebug.TraceIn()
            ' If the sender is not a ToolStripMenuItem, the cast throws, and the exception is
            ' shown by the catch below.
            mnu = CType(eventSender, System.Windows.Forms.ToolStripMenuItem)
            HandlePlantMenu(mnu.Tag, m_CurPlantMenuNode)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#Region "Project menu"

#Region "Project add/delete"
    Private Sub mnProjAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            AddDevice(SOLRIREL.SelectedProjectNode)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProjDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            DeleteDevice(SOLRIREL.SelectedProjectNode, True)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
#End Region

#Region "ProjConnect/Disconnect"

    Private Sub mnProjConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            ConnectDevice(SOLRIREL.SelectedProjectNode)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub mnProjDisconnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            DisconnectDevice(SOLRIREL.SelectedProjectNode)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub


#End Region

#Region "ProjDiagnoseScan"

    ''' <summary>
    ''' The progress form is given Window_Loaded as its load callback. The form is kept in a field
    ''' so the diagnosis update events can advance it and later unload it.
    ''' </summary>
    Private Sub mnProjDiagnoseScan_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()

            'Show diagnosis scan progress window
            m_DiagnosisScanProgressFrm = New frmProgress(Me.Id, "", AddressOf Window_Loaded, Nothing, Nothing)
            ' ShowDialog blocks here until the dialog closes. Closing normally goes through
            ' BeginUnload in Diagnosis_DiagnosisUpdateEvent.
            Call m_DiagnosisScanProgressFrm.ShowDialog(Me)

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps only device nodes whose online state is connected-offline or connected-online. The
    ''' input order is preserved, and an empty input gives an empty list rather than Nothing.
    ''' </summary>
    Private Function GetConnectedDeviceNodes(ByVal projectNodeCollection As ReadOnlyCollection(Of IQuaneVelProjectNode)) As List(Of IQuaneVelProjectNode)
        Dim node As IQuaneVelProjectNode
        Dim retList As New List(Of IQuaneVelProjectNode)

        For Each node In projectNodeCollection

            ' And and Or do not short-circuit in VB, so every part of the condition is evaluated
            ' for every node.
            If (node.NodeTyp = QuaneVelEnumProjectNodeTyp.ID_DEVICE) And _
                ((node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE) Or _
                (node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE)) Then

                retList.Add(node)
            End If
        Next

        Return retList
    End Function

    ''' <summary>
    ''' Runs once per scanned node. It increments the shared counter and reports it as a percentage
    ''' of the nodes to scan.
    ''' </summary>
    Private Sub Diagnosis_ProjectNodeDiagnosisUpdateEvent(ByVal sender As System.Object, ByVal e As QuaneVelEventDiagnosisDataItemArgs)

        Dim dataItem As IQuaneVelProjectNode = e.DataItem.Node
        Dim progressInPercent As Single
        Dim maxProjectNodeCount As Integer

        ' The counter is incremented before the percentage is computed, so the first event already
        ' reports progress. For example, with 4 nodes to scan, the third event gives 3 / 4 * 100 =
        ' 75.
        m_AlreadyScannedDevicesCount += 1

        'Update progress window
        maxProjectNodeCount = SOLRIREL.Project.Collection.Count
        ' When no explicit node list has been set, the divisor falls back to the total number of
        ' nodes in the project.
        If m_DiagnosisProjectNodesToScan IsNot Nothing Then maxProjectNodeCount = m_DiagnosisProjectNodesToScan.Count
        progressInPercent = CType(m_AlreadyScannedDevicesCount / maxProjectNodeCount * 100, Single)
        ' The parameter chooses between a dedicated progress control, which also shows the node
        ' caption, and the generic progress slot under ID_DIAGNOSISSCAN_PROGRESS. The end handler
        ' removes whichever one the same parameter selects.
        If CBool(ProgramParameterShowProgressWindow.Value) Then
            If Not m_DiagnosisScanProgressCtrl Is Nothing Then
                m_DiagnosisScanProgressCtrl.SetProgress(progressInPercent, dataItem.Caption)
            End If
        Else
            SetProgress(ID_DIAGNOSISSCAN_PROGRESS, progressInPercent)
        End If

        ' The modal scan dialog, when present, receives the same percentage and caption as the
        ' progress control or slot.
        If m_DiagnosisScanProgressFrm IsNot Nothing Then
            m_DiagnosisScanProgressFrm.BeginProgress(progressInPercent, dataItem.Caption, Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Handles the end of the scan and undoes the per-scan state that the per-node handler builds
    ''' up.
    ''' </summary>
    Private Sub Diagnosis_DiagnosisUpdateEvent(ByVal sender As Object, ByVal e As QuaneVelEventActionDiagnosisUpdateArgs)
        Dim diagnosis As IQuaneVelDiagnosis = CType(SOLRIREL, IQuaneVelDiagnosis)

        ' Both handlers are removed first, so a late per-node event cannot increment the counter
        ' after the reset below.
        RemoveHandler diagnosis.ProjectNodeDiagnosisUpdateEvent, AddressOf Diagnosis_ProjectNodeDiagnosisUpdateEvent
        RemoveHandler diagnosis.DiagnosisUpdateEvent, AddressOf Diagnosis_DiagnosisUpdateEvent

        'Close progress window
        If CBool(ProgramParameterShowProgressWindow.Value) Then
            ' The control field is cleared after removal so a later scan does not reuse a removed
            ' control.
            If Not m_DiagnosisScanProgressCtrl Is Nothing Then
                RemoveProgress(m_DiagnosisScanProgressCtrl.ProgressId, m_DiagnosisScanProgressCtrl)
                m_DiagnosisScanProgressCtrl = Nothing
            End If
        Else
            RemoveProgress(ID_DIAGNOSISSCAN_PROGRESS, Nothing)
        End If

        'Reset progress variables 
        m_AlreadyScannedDevicesCount = 0
        m_DiagnosisProjectNodesToScan = Nothing

        'Close diagnosis scan progress window
        If Not m_DiagnosisScanProgressFrm Is Nothing AndAlso Not m_DiagnosisScanProgressFrm.IsDisposed AndAlso Not m_DiagnosisScanProgressFrm.IsClosed Then
            Call m_DiagnosisScanProgressFrm.BeginUnload(clsGuid.GetGuid(False), Nothing, Nothing)
        End If

    End Sub

#End Region


#End Region


#Region "Extras menu"

    ''' <summary>
    ''' Builds the Extras menu and its fixed items, then appends the add-in entries registered for
    ''' the Extras menu.
    ''' </summary>
    Private Sub CreateExtrasMenu()
        mnExtras = New System.Windows.Forms.ToolStripMenuItem("&Extras")
        AddMenu("mnExtras", mnExtras)
        Call stripMenu.Items.Add(mnExtras)


        'View
        mnUserManagement = New System.Windows.Forms.ToolStripMenuItem("&Benutzerverwaltung", Nothing, AddressOf mnUserManagement_Click)
        AddMenu("mnUserManagement", mnUserManagement)
        ' The role flags are indexed by the role value minus one. User management also needs a
        ' non-empty options UI class string, while Options is enabled for every user.
        mnUserManagement.Enabled = m_UserRoleFlag(QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR - 1) And m_PWUAOptionsUiClassString <> ""
        Call mnExtras.DropDownItems.Add(mnUserManagement)
        '"システム管理設定画面（メニュー） ユーザー管理画面を開く"

        mnDeviceCatalogueAdministration = New System.Windows.Forms.ToolStripMenuItem("&Gerätekatalog Verwaltung", Nothing, AddressOf mnDeviceCatalogueAdministration_Click)
        AddMenu("mnDeviceCatalogueAdministration", mnDeviceCatalogueAdministration)
        mnDeviceCatalogueAdministration.Enabled = m_UserRoleFlag(QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR - 1)
        Call mnExtras.DropDownItems.Add(mnDeviceCatalogueAdministration)
        '"システム管理設定画面（メニュー） 機器管理画面を開く"

        mnOptions = New System.Windows.Forms.ToolStripMenuItem("&Optionen", Nothing, AddressOf mnOptions_Click)
        AddMenu("mnOptions", mnOptions)
        Call mnExtras.DropDownItems.Add(mnOptions)
        '"システム管理設定画面（メニュー） 環境設定ダイアログを開く"

        mnAddins = New System.Windows.Forms.ToolStripMenuItem("&Addins", Nothing, AddressOf mnAddins_Click)
        AddMenu("mnAddins", mnAddins)
        mnAddins.Enabled = m_UserRoleFlag(QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR - 1)
        Call mnExtras.DropDownItems.Add(mnAddins)
        '"システム管理設定画面（メニュー） アドインマネージャを開く"

        'Add dynamic addins
        UpdateAddinMenu(QuaneVelEnumMenuTyp.ID_MENU_EXTRAS)
    End Sub

    ''' <remarks>C060</remarks>
    Sub mnUserManagement_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'SUP-XXXX, SUP-XXXX
        PWPOUiKernel.BeginShowModalWindow(clsGuid.GetGuid(False), PWUA, QuaneVelEnumUserinterfaceType.PW_FRM_MANAGEMENT, "", Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Looks up a predefined add-in registered under "CatalogueAdministration". The three variables
    ''' given to the lookup are then passed on to the modal window call.
    ''' </summary>
    Sub mnDeviceCatalogueAdministration_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'Object for catalogue administration
        Dim objAddinWrap As clsAddinWrapper = Nothing

        'Declaration of variables for addin function
        Dim FunctionName As String = ""
        Dim FunctionUiKernel As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
        Dim FunctionParamsString As String = ""

        'Get device administration Addin
        objAddinWrap = GetFunctionPredefinedAddIn("CatalogueAdministration", FunctionName, FunctionUiKernel, FunctionParamsString)

        ' With no such add-in, the built-in device selector form is shown as the catalogue UI
        ' instead.
        If Not (objAddinWrap Is Nothing) Then
            'Show catalogue administration UI using the addin
            PWPOUiKernel.BeginShowModalWindow(clsGuid.GetGuid(False), objAddinWrap.Addin, FunctionUiKernel, FunctionParamsString, Nothing, Nothing, Nothing)
        Else
            'Open the standard device catalogue administration UI

            Dim frmDeviceSelector As frmDeviceSelector = New frmDeviceSelector
            ' A form shown with ShowDialog is not disposed when it closes, so Dispose is called
            ' explicitly after the dialog returns.
            Call frmDeviceSelector.ShowDialog(QuaneVel.MainForm)
            Call frmDeviceSelector.Dispose()

        End If

    End Sub

    Sub mnOptions_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Call frmOptions.FactoryShowDialog(Me)
    End Sub

    ''' <remarks>C070</remarks>
    Sub mnAddins_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'show addin manager
        If (frmAddinManager.FactoryShowDialog(Me) = True) Then
            'update the dynamic menus 
            UpdateAddinMenus()
        End If
    End Sub

#End Region

#Region "Window menu"

    ''' <summary>
    ''' Replaces the numbered window entries of the Window menu with one entry per open child
    ''' window, checking the active one. Only the first CMENU_WINDOW_MAX_COUNT windows get entries;
    ''' any further windows are reached through the extra-windows item.
    ''' </summary>
    Private Sub CreateWindowMenuList()
        Dim win As IQuaneVelWindow
        Dim frm As frmPWStdForm
        Dim id As String
        Dim mnu As ToolStripMenuItem

        Dim actwin As IQuaneVelWindow
        Dim cnt As Integer
        Dim i As Integer, maxcnt As Integer
        Dim windows As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelWindow)

        Try
            PWDebug.TraceIn()

            'get all open windows
            windows = PWPO.WindowCollection

            'move previous menu items
            maxcnt = m_WindowMenuListCol.Count
            ' The old entries are removed from the drop-down by iterating the stored collection
            ' from 1 to Count, which matches its one-based Item indexing.
            For i = 1 To maxcnt
                mnWindow.DropDownItems.Remove(CType(m_WindowMenuListCol.Item(i), ToolStripMenuItem))
            Next

            ' A fresh collection replaces the old one, so ids from closed windows do not remain.
            m_WindowMenuListCol = New clsCollection

            actwin = modGlobalVariables.MainForm.GetActiveWindow

            'create new menu items for each child window
            cnt = 0
            ' Only frmPWStdForm windows flagged as child windows are counted, so the numbering
            ' skips every other window.
            For Each win In windows
                If TypeOf win Is frmPWStdForm Then
                    frm = CType(win, frmPWStdForm)
                    If frm.ChildWindow Then
                        cnt += 1
                        If cnt <= CMENU_WINDOW_MAX_COUNT Then
                            id = CType(win, IQuaneVelDescriptor).Id
                            ' Str puts a leading space before positive numbers, so Trim is needed.
                            ' The "&" makes the number the item's access key.
                            mnu = New ToolStripMenuItem("&" & Trim(Str(cnt)) & " " & win.Caption)
                            AddHandler mnu.Click, AddressOf mnWindowList_Click
                            If win Is actwin Then mnu.Checked = True
                            Me.mnWindow.DropDownItems.Add(mnu)
                            ' The window id stored in Tag is what mnWindowList_Click uses to find
                            ' the window again.
                            mnu.Tag = id
                            m_WindowMenuListCol.Add(mnu, id)
                        End If
                    End If
                End If
            Next

            ' If the limit were 9 and 12 child windows were open, entries 1 to 9 would be added,
            ' cnt would end at 12, and the extra-windows separator and item would be shown.
            mnAdditionalWindowsSep.Visible = cnt > CMENU_WINDOW_MAX_COUNT
            mnAdditionalWindows.Visible = cnt > CMENU_WINDOW_MAX_COUNT
            mnWindowListSep.Visible = cnt > 0

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed part of the Window menu. Items are added in display order, so the numbered
    ''' window entries that CreateWindowMenuList appends later appear after the last separator added
    ''' here.
    ''' </summary>
    Private Sub CreateWindowMenu()
        mnWindow = New System.Windows.Forms.ToolStripMenuItem("&Fenster") 'SUP-XXXXX
        AddHandler mnWindow.DropDownOpening, AddressOf mnWindow_DropDownOpening
        AddMenu("mnWindow", mnWindow)
        Call stripMenu.Items.Add(mnWindow)

        'View
        mnClassicMDI = New System.Windows.Forms.ToolStripMenuItem("&Klassische Ansicht", Nothing, AddressOf mnMDISwitch_Click)
        AddMenu("mnClassicMDI", mnClassicMDI)
        Call mnWindow.DropDownItems.Add(mnClassicMDI)

        Call mnWindow.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)

        'View
        mnArrange = New System.Windows.Forms.ToolStripMenuItem("&Fenster anordnen", Nothing, AddressOf mnArrange_Click)
        ' Cascade arrangement is shown only outside tabbed MDI, and rebalancing only inside it,
        ' based on the mode when the menu is built.
        mnArrange.Visible = Not TabbedMDI
        AddMenu("mnArrange", mnArrange)
        Call mnWindow.DropDownItems.Add(mnArrange)

        'rebalance
        mnRebalance = New System.Windows.Forms.ToolStripMenuItem("&Ausgleichen", Nothing, AddressOf mnRebalance_Click)
        mnRebalance.Visible = TabbedMDI
        AddMenu("mnRebalance", mnRebalance)
        Call mnWindow.DropDownItems.Add(mnRebalance)

        'Next window
        mnNextWindow = New System.Windows.Forms.ToolStripMenuItem("&Nächstes Fenster", Nothing, AddressOf mnNextWindow_Click, _
            Keys.F6)
        ' Set again: under Mono the constructor with shortcut keys leaves ShortcutKeys at None.
        mnNextWindow.ShortcutKeys = Keys.F6
        ' The key is registered only after ShortcutKeys has been set again.
        AddMenu("mnNextWindow", mnNextWindow)
        Call mnWindow.DropDownItems.Add(mnNextWindow)

        'View
        mnCloseAll = New System.Windows.Forms.ToolStripMenuItem("&Alle Fenster schließen", Nothing, AddressOf mnCloseAll_Click)
        AddMenu("mnCloseAll", mnCloseAll)
        Call mnWindow.DropDownItems.Add(mnCloseAll)

        'SUP-XXXXX
        'Sep
        mnAdditionalWindowsSep = New System.Windows.Forms.ToolStripSeparator
        Call mnWindow.DropDownItems.Add(mnAdditionalWindowsSep)
        ' This separator and the following item stay hidden until more child windows are open than
        ' the menu can list.
        mnAdditionalWindowsSep.Visible = False
        'Mehr...
        mnAdditionalWindows = New System.Windows.Forms.ToolStripMenuItem("&Weitere Fenster...", Nothing, AddressOf mnAdditionalWindows_Click)
        AddMenu("mnAdditionalWindows", mnAdditionalWindows)
        mnAdditionalWindows.Visible = False
        Call mnWindow.DropDownItems.Add(mnAdditionalWindows)

        'SUP-XXXXX
        mnWindowListSep = New System.Windows.Forms.ToolStripSeparator
        mnWindowListSep.Visible = False 'only visible if there are any displayable open windows
        Call mnWindow.DropDownItems.Add(mnWindowListSep)
    End Sub

    ''' <summary>
    ''' The list is rebuilt on every opening, so it reflects windows opened or closed since the last
    ''' time and the current active window.
    ''' </summary>
    Private Sub mnWindow_DropDownOpening(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'SUP-XXXXX
        Try
            PWDebug.TraceIn()
            CreateWindowMenuList()
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 【仕様提案】メニュー(Window)・ウィンドウ整列
    ''' 例：Windows標準機能（カスケード表示）を呼び出す
    ''' </summary>
    ''' <remarks>C080</remarks>
    Sub mnArrange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim win As IQuaneVelWindow
        Dim frm As frmPWStdForm
        Dim windows As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelWindow)

        'get all open windows
        windows = PWPO.WindowCollection

        ' The window collection is cascaded first. Classic-MDI child windows that have a non-empty
        ' default size are then given that client size, so cascading does not leave them at
        ' arbitrary sizes.
        Call Me.LayoutMdi(MdiLayout.Cascade)

        For Each win In windows
            If TypeOf win Is frmPWStdForm Then
                frm = CType(win, frmPWStdForm)
                If frm.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsClassicMDI Then
                    If Not frm.DefaultMDISize.IsEmpty Then
                        frm.MDIChild.ClientSize = New System.Drawing.Size(frm.DefaultMDISize.Width, frm.DefaultMDISize.Height)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 【仕様提案】メニュー(Window)・バランスの調整
    ''' </summary>
    ''' <remarks>C090</remarks>
    Sub mnRebalance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Any prominent leaf is reset before the tab group is rebalanced.
        If Me.tabgrpMain.RootSequence.ContainsProminent(True) Then
            Me.tabgrpMain.ResetProminentLeaf()
        End If
        Me.tabgrpMain.Rebalance()
    End Sub

    ''' <summary>
    ''' 【仕様提案】メニュー(Window)・次のウィンドウ
    ''' </summary>
    ''' <remarks>C100</remarks>
    Sub mnNextWindow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Activates the child window that follows the active one in collection order, wrapping
        ' around to the first. For example, with children A, B, C: if B is active, C is shown; if
        ' C is active, the loop ends without a later match and A is shown; if none is active, A is
        ' shown.
        Dim firstWin As IQuaneVelWindow
        Dim nextWin As IQuaneVelWindow
        Dim actWin As IQuaneVelWindow
        Dim windows As ReadOnlyCollection(Of JALREFEN.Interfaces.IQuaneVelWindow)
        Dim first As Boolean

        Try
            PWDebug.TraceIn()

            actWin = Nothing

            'get all open windows
            windows = PWPO.WindowCollection

            first = False
            firstWin = Nothing

            actWin = GetActiveWindow()

            For Each nextWin In windows
                If TypeOf nextWin Is frmPWStdForm Then
                    If CType(nextWin, frmPWStdForm).ChildWindow Then

                        ' The first child window is remembered as the wrap-around target in case
                        ' no later child follows the active one.
                        If firstWin Is Nothing Then
                            firstWin = nextWin
                        End If

                        If nextWin Is actWin Then
                            first = True

                        ElseIf first Then

                            ' firstWin is reused to hold the actual target once a child after the
                            ' active window is found.
                            firstWin = nextWin
                            Exit For
                        End If
                    End If
                End If
            Next

            'activate next window
            If Not firstWin Is Nothing Then firstWin.BeginShow(clsGuid.GetGuid(False), Nothing, Nothing)

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 【仕様提案】メニュー(Window)・すべてのウィンドウを閉じる
    ''' </summary>
    ''' <remarks>C110</remarks>
    Sub mnCloseAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            CloseAllWindows(False)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' 【仕様提案】メニュー(Window)・クラシック画面
    ''' </summary>
    ''' <remarks>C120, C130</remarks>
    Sub mnMDISwitch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The item's checked state is taken as the current mode, and its opposite is requested.
        SetClassicView(Not mnClassicMDI.Checked)
    End Sub

    ''' <remarks>C140</remarks>
    Private Sub mnWindowList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim id As String = ""
        Dim win As IQuaneVelWindow
        ' The id comes from the Tag set in CreateWindowMenuList. An empty id is ignored.
        id = CStr(CType(sender, ToolStripMenuItem).Tag)
        If id <> "" Then
            ' The window may have closed since the menu was built, so a lookup that returns
            ' Nothing is skipped by the check below.
            win = PWPO.GetWindow(id)
            'SUP-XXXXX
            If Not win Is Nothing Then win.BeginShow(clsGuid.GetGuid(False), Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' This frmWindowList ShowDialog returns the chosen window id as a string, and an empty string
    ''' means no selection. The form is disposed in both cases.
    ''' </summary>
    Sub mnAdditionalWindows_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim frm As frmWindowList
        Dim id As String

        frm = New frmWindowList
        id = frm.ShowDialog()
        If id <> "" Then
            Dim win As IQuaneVelWindow = PWPO.GetWindow(id)
            'SUP-XXXXX
            If Not win Is Nothing Then win.BeginShow(clsGuid.GetGuid(False), Nothing, Nothing)
        End If
        Call frm.Dispose()
    End Sub

#End Region

#Region "Help menu"

    ''' <summary>
    ''' Builds the Help menu with Contents and About, then appends the add-in entries registered for
    ''' Help.
    ''' </summary>
    Private Sub CreateHelpMenu()
        mnHelp = New System.Windows.Forms.ToolStripMenuItem("&Hilfe") 'SUP-XXXXX
        AddMenu("mnHelp", mnHelp)
        Call stripMenu.Items.Add(mnHelp)

#If Not 0 Then '#NOHELP 
        ' "Not 0" is True in VB, so this block is always compiled and the Contents item is always
        ' added.
        mnContents = New System.Windows.Forms.ToolStripMenuItem("&Inhalt", Nothing, AddressOf mnContents_Click)
        AddMenu("mnContent", mnContents)
        Call mnHelp.DropDownItems.Add(mnContents)
#End If

        mnAbout = New System.Windows.Forms.ToolStripMenuItem("Info &über", _
            Nothing, AddressOf mnAbout_Click)
        AddMenu("mnAbout", mnAbout)


        Call mnHelp.DropDownItems.Add(mnAbout)

        'Add dynamic addins
        UpdateAddinMenu(QuaneVelEnumMenuTyp.ID_MENU_HELP)
    End Sub

    ''' <summary>
    ''' Opens the About window modally through the UI kernel, with PWPO as the owning object.
    ''' </summary>
    Sub mnAbout_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'SUP-XXXX
        PWPOUiKernel.BeginShowModalWindow(clsGuid.GetGuid(False), PWPO, QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT, "", Nothing, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Unlike the other Help handler, this one routes exceptions from the help call to the debug
    ''' display.
    ''' </summary>
    Sub mnContents_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Try
            PWDebug.TraceIn()
            clsHelp.ShowHelp()
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Walks the plant tree depth first in pre-order and adds every attached project node to
    ''' nodcol, keyed by its descriptor Id. Plant nodes without a project node are skipped, but
    ''' their children are still visited.
    ''' </summary>
    Private Sub GetProjectNodes(ByVal nodcol As clsCollection, ByVal node As IQuaneVelPlantNode)
        Dim i As Integer

        If Not node.ProjectNode Is Nothing Then
            nodcol.Add(node.ProjectNode, CType(node.ProjectNode, IQuaneVelDescriptor).Id)
        End If
        For i = 0 To node.Children.Count - 1
            GetProjectNodes(nodcol, node.Children(i))
        Next
    End Sub


End Class

End Namespace
