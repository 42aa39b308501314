' Browses the device catalogue in one of four modes: the docked catalogue, the add-device dialog,
' the topology-scan dialog and the catalogue administration dialog. OnInitialized picks the mode
' from the UiTypInfo marker. RefreshCatalogue takes a snapshot of the kernel catalogue into
' m_CatList and rebuilds four trees (vendor, group, type, protocol). Selecting a tree node makes
' UpdateNode filter that snapshot into the device list control, and SetTreeInfo labels the result.
' Kernel events are moved onto the UI thread with BeginInvoke, and a catalogue visibility change
' only sets m_bDirty, so the rebuild waits for the next tree select, tab click or kernel
' selection. Settings and list layout are kept per mode in separate sections below the user's
' registry path and are written back on unload.
#Region " Imports "

Imports System.Collections.ObjectModel
Imports System.IO.Path
Imports JALREFEN
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports PWUtil5.clsGuid
Imports PWUtil5.clsLanguageString
Imports PWUtil5.clsRegistry
Imports PWUtil5.clsStringUtil
Imports PWUtil.Catalogue.Classes
Imports PWUtil.Catalogue.Controls

#End Region ' Imports

''' <summary>
''' The ctrlPWBase hooks drive the lifetime. OnInitialized picks the mode, loads settings and
''' subscribes to kernel events. OnLanguage sets texts and builds the trees. OnLoad wires the dialog
''' buttons. OnUnload saves settings and unsubscribes again.
''' </summary>
Public Class ctrlDeviceCatalogue
    Inherits ctrlPWBase

#Region " Declarations / Variables "

    'Catalogue Tree
    Private Const CINTERFACE As Integer = 0
    ''' <summary>
    ''' CINTERFACE to CROOT are indices of the fixed images at the start of imgTree, and CMAXIMAGE
    ''' (7) is how many there are. Every image at index 7 or above is a vendor icon added by the
    ''' latest RefreshCatalogue.
    ''' </summary>
    Private Const CDEVICE As Integer = 1
    Private Const CGATEWAY As Integer = 2
    Private Const CBLOCK As Integer = 3
    Private Const CGROUP As Integer = 4
    Private Const CQUANEVEL As Integer = 5
    Private Const CROOT As Integer = 6
    Private Const CMAXIMAGE As Integer = 7

    'Catalogue Element Typ
    Private Const CTYPE_INTERFACE As Integer = 0
    ''' <summary>
    ''' These values go into TreeNode.Tag and also index m_TypeDescriptionStr. For the fixed type
    ''' nodes they are also written as numbers into the saved selection path, so SelectNode can find
    ''' a type node whatever its translated text.
    ''' </summary>
    Private Const CTYPE_DEVICE As Integer = 1
    Private Const CTYPE_GATEWAY As Integer = 2
    Private Const CTYPE_BLOCK As Integer = 3
    Private Const CTYPE_GROUP As Integer = 4
    Private Const CTYPE_COMPANY As Integer = 5
    Private Const CTYPE_PROTOCOL As Integer = 6
    Private Const CTYPE_ROOT As Integer = 7     'Pseudoeintrag

    'Breite der Spalten
    Private Const BROAD_COL_MINWIDTH As Integer = 100
    Private Const NARROW_COL_MINWIDTH As Integer = 50

    'ButtomArea height
    Private Const BOTTOMAREA_NORMAL_HEIGHT As Integer = BOTTOMAREA_ADMIN_HEIGHT + 7
    Private Const BOTTOMAREA_ADMIN_HEIGHT As Integer = 49

    'Trennzeichen im Pfad
    Private Const CNODE_PATH_DELIMITER As Char = Microsoft.VisualBasic.vbCr

    'Local variables
    Private m_CurrentLCID As Integer = 0
    ''' <summary>
    ''' Held only while m_CatList is read or replaced (RefreshCatalogue, UpdateNode, OnUnload,
    ''' btOk_Click). A reload can swap in a new list while another method still works on the
    ''' snapshot it took.
    ''' </summary>
    Private m_LockObject As New Object
    ''' <summary>
    ''' Set around each programmatic change of ctrlDeviceList.SelectedItem.
    ''' ctrlDeviceList_ItemSelected then does not echo the kernel's own selection back through
    ''' BeginSetSelectedCatalogueNode.
    ''' </summary>
    Private m_BlockSelectedNode As Boolean = False
    ''' <summary>
    ''' Set by any check change in administration mode. btOk_Click only pushes visibility changes to
    ''' the catalogue while it is set.
    ''' </summary>
    Private m_CatalogChanged As Boolean = False
    ''' <summary>
    ''' Wraps every node of m_SOLRIREL.Catalogue.Collection. It is rebuilt on forced reloads and
    ''' also carries the per-item Checked state that the administration mode edits.
    ''' </summary>
    Private m_CatList As List(Of clsCatalogueItem) = Nothing
    Private m_Mode As enumCtrlMode = enumCtrlMode.catalogue
    ''' <summary>
    ''' Together with m_TreeViewWidth this holds the tree panel state. While the panel is hidden,
    ''' m_TreeViewWidth keeps the width to restore. After UpdateTreeView has applied a width it is
    ''' reset to 0.
    ''' </summary>
    Private m_TreeViewVisible As Boolean
    Private m_TreeViewWidth As Integer
    Private m_ShowHidden As Boolean
    ''' <summary>
    ''' Only the catalogue mode loads this from settings and shows its checkbox. When set,
    ''' UpdateNode applies the same project-compatibility filter that the two add dialogs always
    ''' apply.
    ''' </summary>
    Private m_OnlyComatible As Boolean = False
    ''' <summary>
    ''' Set from catalogue node visibility events, cleared by RefreshCatalogue. Handlers that read
    ''' it rebuild the trees before they use them.
    ''' </summary>
    Private m_bDirty As Boolean = False

    ' Sprache Konstanten
    Private m_AllDevicesStr As String
    Private m_DriverStr As String
    Private m_DeviceStr As String
    Private m_GatewayStr As String
    Private m_NoDevicesStr As String
    ''' <summary>
    ''' Sized 0..CMAXIMAGE (0..7) so it can be indexed by every CTYPE_ value. SetLanguage fills all
    ''' slots except CTYPE_PROTOCOL, and SetTreeInfo reads them.
    ''' </summary>
    Private m_TypeDescriptionStr(CMAXIMAGE) As String

    'Local objects
    Private m_Source As clsAddin
    ''' <summary>
    ''' Kernel reached through m_Source in OnInitialized. It supplies the catalogue, the selected
    ''' project and catalogue nodes, the user role and the events this control subscribes to.
    ''' </summary>
    Private m_SOLRIREL As IQuaneVelKernel
    Private m_Language As PWUtil5.clsControlLanguageHelper
    Private m_NameStr As String
    ''' <summary>
    ''' Rebuilt with each protocol tree. Items are protocol names and keys are protocol Ids, stored
    ''' in tree-building order. GetProtocolIdForTreeNode uses it to turn a protocol tree node back
    ''' into an Id.
    ''' </summary>
    Private m_ColProt As clsCollection

    ''' <summary>
    ''' Current user's registry path from the system information. Every stored setting and list
    ''' layout goes under it, followed by the mode's section name.
    ''' </summary>
    Private m_Section As String = ""
    ''' <summary>
    ''' Role ladder filled in OnInitialized. Index 3 (planning engineer or higher) allows adding
    ''' catalogue nodes to the project. Index 4 (administrator) shows the hidden-devices option and
    ''' lets hidden nodes be listed.
    ''' </summary>
    Private m_UserFlags(5) As Boolean
    ''' <summary>
    ''' Lets OnParentVisibleChanged apply the loaded tree width only the first time the parent
    ''' becomes visible.
    ''' </summary>
    Private m_TrewViewWidthInit As Boolean = True
    ''' <summary>
    ''' Protocols supported by the selected project node's catalogue object, or Nothing when no
    ''' project node is selected. UpdateNode matches device required protocols against it.
    ''' </summary>
    Private m_SupoortedProtcol As ReadOnlyCollection(Of QuaneVelProtocol) = Nothing

#End Region ' Declarations / Variables 

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The four list handlers are attached by hand, not with Handles, because OnLanguage replaces
    ''' ctrlDeviceList and has to attach the same four again. ItemCountChanged uses a Handles
    ''' clause, so VB moves it to the new instance by itself.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        AddHandler ctrlDeviceList.ItemSelected, AddressOf ctrlDeviceList_ItemSelected
        AddHandler ctrlDeviceList.ItemDblClicked, AddressOf ctrlDeviceList_ItemDblClicked
        AddHandler ctrlDeviceList.ItemCheckedChanged, AddressOf ctrlDeviceList_ItemCheckedChanged
        AddHandler ctrlDeviceList.ItemShowContextMenu, AddressOf ctrlDeviceList_ItemShowContextMenu
    End Sub

    ''' <summary>
    ''' Shared reference to the catalogue-mode instance, set in OnInitialized and cleared in
    ''' OnUnload. Through it the administration dialog's OK button can rebuild the docked catalogue
    ''' after changing node visibility.
    ''' </summary>
    Private Shared m_LoadedDeviceCatalog As ctrlDeviceCatalogue = Nothing

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Adds the catalogue node below the kernel's selected project node, passing a newly generated
    ''' id from clsGuid.GetGuid. Nothing happens without planning-engineer rights (m_UserFlags(3))
    ''' or with a Nothing node. Exceptions are reported, not rethrown.
    ''' </summary>
    Private Sub AddNode(ByVal catnod As IQuaneVelCatalogueNode)
        Try
            PWDebug.TraceIn()

            If m_UserFlags(3) = True Then
                If catnod IsNot Nothing Then
                    m_SOLRIREL.UserInterface.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(), _
                                                                        m_SOLRIREL.SelectedProjectNode, _
                                                                        catnod)
                End If
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the tab order to trees: 0 vendor, 1 group, 2 type, 3 protocol. Any other index gives
    ''' Nothing, and callers pass that straight on.
    ''' </summary>
    Private Function GetActivatedTree() As TreeView
        Select Case tabSort.SelectedIndex
            Case 0
                Return treeCompany
            Case 1
                Return treeGroup
            Case 2
                Return treeTyp
            Case 3
                Return treeProtocoll
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Must return the same section strings that LoadSettings and SaveSettings build for each mode.
    ''' OnLanguage uses it to save and restore the list layout in the same place.
    ''' </summary>
    Private Function GetSettingsSectionName() As String
        Select Case m_Mode
            Case enumCtrlMode.catalogue
                Return "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\Catalog"
            Case enumCtrlMode.catalogueadmin
                Return "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\CatAdmin"
            Case Else
                Return "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\AddDevice"
        End Select
    End Function

    ''' <summary>
    ''' Reads this mode's settings. The defaults differ by mode: the tree shows by default only in
    ''' catalogue mode, and hidden devices show by default only in administration. The control size
    ''' is restored only for the administration dialog.
    ''' </summary>
    Private Sub LoadSettings()
        'Sectionname 
        Dim lSectionName As String
        'Values
        Dim lTreeViewVisibleVal As String, _
            lShowHiddenVal As String = "0"

        lTreeViewVisibleVal = "0"

        Select Case m_Mode
            Case enumCtrlMode.catalogue
                lTreeViewVisibleVal = "1"
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\Catalog"
            Case enumCtrlMode.catalogueadmin
                lShowHiddenVal = "1"
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\CatAdmin"
            Case Else
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\AddDevice"
        End Select


        ' The size is stored as "WidthxHeight". NextString is used to split off the part before
        ' "x", and what remains in lTemp is read as the height, so "640x480" restores Width 640
        ' and Height 480. Parts that are not numeric leave the current size.
        If m_Mode = enumCtrlMode.catalogueadmin Then
            Dim lTemp As String = ""
            Dim lChr As String
            lTemp = GetSettingExt( _
                        m_Section, _
                        lSectionName, _
                        "ControlSize", _
                        "" _
                        )
            lChr = NextString(lTemp, "x")
            If IsNumeric(lChr) Then Width = Val(lChr)
            If IsNumeric(lTemp) Then Height = Val(lTemp)
        End If

        'Set Treeview
        If m_Mode = enumCtrlMode.catalogue Then
            m_TreeViewVisible = True
        Else
            ' Outside catalogue mode the stored flag decides; a value of "0", or a non-numeric one
            ' (Val gives 0), hides the tree.
            m_TreeViewVisible = Val(GetSettingExt(m_Section, lSectionName, "TreeViewVisible", lTreeViewVisibleVal)) <> 0
        End If
        ' Falls back to the designer width of pnlLeft. On a primary screen whose working area is
        ' 1920 pixels wide, a stored 1500 is cut to 1344 (1920 × 0.7) by the next line.
        m_TreeViewWidth = Val(GetSettingExt(m_Section, lSectionName, "TreeViewWidth", pnlLeft.Width.ToString))

        'Set Visibilitywith 70% of screen width as maximum
        m_TreeViewWidth = Math.Min(Screen.PrimaryScreen.WorkingArea.Width * 0.7, m_TreeViewWidth)

        m_ShowHidden = Val(GetSettingExt(m_Section, lSectionName, "ShowHiddenDevices", lShowHiddenVal)) <> 0

        ' Nur kompatible Geräte.
        If m_Mode = enumCtrlMode.catalogue Then
            ' Only the catalogue mode keeps this option; the dialogs apply project compatibility
            ' anyway in UpdateNode.
            m_OnlyComatible = Val(GetSettingExt(m_Section, lSectionName, "OnlyCompatible", "0")) <> 0
        Else
            m_OnlyComatible = False
        End If

        ' The list layout path is the registry path, the section and the list control's name
        ' joined with Path.Combine. SaveLayout in SaveSettings and OnLanguage uses the same path.
        ctrlDeviceList.RestoreLayout(Combine(m_Section, lSectionName, ctrlDeviceList.Name))

        ' The fields are set before the checkboxes. Both CheckedChanged handlers compare against
        ' the fields and find nothing changed, so no refresh runs during loading.
        chkShowHidden.Checked = m_ShowHidden
        chkOnlyCompatibleDevices.Checked = m_OnlyComatible
    End Sub

    ''' <summary>
    ''' Writes back what LoadSettings reads, using the same section per mode. The size is saved only
    ''' for administration and OnlyCompatible only for the catalogue.
    ''' </summary>
    Private Sub SaveSettings()
        Dim lSectionName As String

        Select Case m_Mode
            Case enumCtrlMode.catalogue
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\Catalog"
            Case enumCtrlMode.catalogueadmin
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\CatAdmin"
            Case Else
                lSectionName = "Settings\{4B288AF5-5C9F-4092-A5B5-69E46B101BB5}\AddDevice"
        End Select

        If m_Mode = enumCtrlMode.catalogueadmin Then
            SaveSettingExt( _
                        m_Section, _
                        lSectionName, _
                        "ControlSize", _
                        Me.Width & "x" & Me.Height _
                        )
        End If

        SaveSettingExt(m_Section, lSectionName, "TreeViewVisible", IIf(m_TreeViewVisible = True, "1", "0"))
        ' While the tree is hidden, pnlLeft.Width is 0, so the width kept in m_TreeViewWidth is
        ' saved instead. The next load can then restore the real width.
        SaveSettingExt(m_Section, lSectionName, "TreeViewWidth", IIf(m_TreeViewVisible = True, pnlLeft.Width, m_TreeViewWidth))
        SaveSettingExt(m_Section, lSectionName, "ShowHiddenDevices", IIf(m_ShowHidden = True, "1", "0"))

        ' Same path as RestoreLayout in LoadSettings, so the column layout round-trips per mode.
        ctrlDeviceList.SaveLayout(Combine(m_Section, lSectionName, ctrlDeviceList.Name))

        If m_Mode = enumCtrlMode.catalogue Then
            SaveSettingExt(m_Section, lSectionName, "OnlyCompatible", IIf(m_OnlyComatible = True, "1", "0"))
        End If
    End Sub

    ''' <summary>
    ''' Caches the supported protocols of the selected project node for UpdateNode's compatibility
    ''' filter. The list is refiltered at once only when the compatibility option is on; the dialogs
    ''' pick up the new cache at their next UpdateNode.
    ''' </summary>
    Private Sub SetSelectedProjectNode()
        Dim lPrNode As IQuaneVelProjectNode

        lPrNode = m_SOLRIREL.SelectedProjectNode
        If lPrNode Is Nothing Then
            m_SupoortedProtcol = Nothing
        Else
            m_SupoortedProtcol = lPrNode.CatalogueObject.SupportedProtocols
        End If

        If m_OnlyComatible Then UpdateNode(GetActivatedTree)
    End Sub

    ''' <summary>
    ''' Fills the path and description labels for the tree's selected node. With no selection both
    ''' labels are cleared.
    ''' </summary>
    Private Sub SetTreeInfo(ByVal tree As TreeView)
        Dim lText As String
        Dim lType As Integer
        If tree.SelectedNode Is Nothing Then
            lblPath.Text = ""
            lblDesc.Text = ""
        Else
            With tree.SelectedNode
                lText = .FullPath
                ' For example, with a selected node "Alle Geräte\V\Gerät(e)", 12 listed items and
                ' 40 in total, the label reads " Alle Geräte\V\Gerät(e) (12/40 DTMs)". The tooltip
                ' keeps the bare path.
                lText &= " (" & ctrlDeviceList.ItemCount.ToString & _
                          "/" & ctrlDeviceList.AllItemCount.ToString & " " & "DTMs)"
                lblPath.Text = " " & lText
                ToolTip.SetToolTip(lblPath, .FullPath)
                ' The Tag holds a CTYPE_ value that indexes m_TypeDescriptionStr. Root nodes use
                ' their own type description. Protocol tree children get no description.
                lType = CType(.Tag, Integer)
                If IsNothing(.Parent) Then
                    lText = m_TypeDescriptionStr(lType)
                ElseIf tree Is treeProtocoll Then
                    lText = ""
                Else
                    lText = m_TypeDescriptionStr(lType)
                    ' Directly under the root, vendor and group nodes prefix their own text; a
                    ' vendor node "V" gives "V DTM Komponente(n)". Deeper type nodes get the
                    ' parent's text in front, so the device node under vendor "V" reads "V
                    ' Gerät(e)".
                    Select Case CType(.Parent.Tag, Integer)
                        Case CTYPE_ROOT
                            If lType = CTYPE_COMPANY Or _
                               lType = CTYPE_GROUP Then
                                lText = .Text & " " & lText
                            End If
                        Case Else
                            If lType = CTYPE_GROUP Then
                                lText = .Text & " " & lText
                            End If
                            lText = .Parent.Text & " " & lText
                    End Select
                End If
                lblDesc.Text = lText
            End With
        End If
    End Sub

    ''' <summary>
    ''' Reloads every language-dependent text from MainLanguage, with German fallbacks. Most callers
    ''' then rebuild the trees, because node texts such as "Alle Geräte" and the type names are
    ''' copied into the nodes when they are created.
    ''' </summary>
    Private Sub SetLanguage(Optional ByVal refreshcatalogueflag As Boolean = True)
        Dim lClassName As String
        Dim lString As String = ""

        m_Language.Update()
        lClassName = TypeName(Me)

        'Local language depended constants
        m_AllDevicesStr = m_Source.MainLanguage.GetString(lClassName, "AllDevices", "Alle Geräte")
        m_DriverStr = m_Source.MainLanguage.GetString(lClassName, "Driver", "Treiber")
        m_DeviceStr = m_Source.MainLanguage.GetString(lClassName, "Device", "Gerät")
        m_GatewayStr = m_Source.MainLanguage.GetString(lClassName, "Gateway", "Gateway")
        m_NoDevicesStr = m_Source.MainLanguage.GetString(lClassName, "NoDevices", "Keine Geräte zum Auswahl")

        'Local info strings
        m_TypeDescriptionStr(CTYPE_INTERFACE) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_INTERFACE)), "Treiber")
        m_TypeDescriptionStr(CTYPE_DEVICE) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_DEVICE)), "Gerät(e)")
        m_TypeDescriptionStr(CTYPE_GATEWAY) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_GATEWAY)), "Gateway(s)")
        m_TypeDescriptionStr(CTYPE_BLOCK) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_BLOCK)), "Blockgerät(e)")
        m_TypeDescriptionStr(CTYPE_GROUP) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_GROUP)), "DTM Komponente(n)")
        m_TypeDescriptionStr(CTYPE_COMPANY) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_COMPANY)), "DTM Komponente(n)")
        m_TypeDescriptionStr(CTYPE_ROOT) = m_Source.MainLanguage.GetString(lClassName, "Type" & Trim(Str(CTYPE_ROOT)), "Alle Geräte")

        'Local tabpage
        TabPageCompany.Title = m_Source.MainLanguage.GetString(lClassName, "TabPageCompany", "Hersteller")
        TabPageTyp.Title = m_Source.MainLanguage.GetString(lClassName, "TabPageTyp", "Typ")
        TabPageGroup.Title = m_Source.MainLanguage.GetString(lClassName, "TabPageGroup", "Gruppe")
        TabPageProtocol.Title = m_Source.MainLanguage.GetString(lClassName, "TabPageProtocol", "Protokoll")

        ' Only the dialog modes set a window caption; the docked catalogue keeps the caption its
        ' host gives it.
        Select Case m_Mode
            Case enumCtrlMode.addcatalogue, enumCtrlMode.scan
                lString = m_Source.MainLanguage.GetString(lClassName, "AddDevice", "Gerät für")
                Wnd.BeginSetCaption(clsGuid.GetGuid(), lString, Nothing, Nothing)
            Case enumCtrlMode.catalogueadmin
                lString = m_Source.MainLanguage.GetString(lClassName, "CatalogueAdmin", "Gerätekatalog Verwaltung")
                Wnd.BeginSetCaption(clsGuid.GetGuid(), lString, Nothing, Nothing)
        End Select

        ctrlDeviceList.SetLanguage(m_Language)

        TitleBar1.Text = m_Source.MainLanguage.GetString(lClassName, "TitleBar1", "Baum-Ansicht")
        ' Cached so that IQuaneVelInfomation_Name can return it without going back to the add-in.
        m_NameStr = CType(m_Source, IQuaneVelInfomation).Name

        ' The trees are built here, so changing language rebuilds them with the new texts.
        If refreshcatalogueflag Then
            'Update tree
            RefreshCatalogue(False)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the four trees from the catalogue snapshot and then restores the earlier selection
    ''' by path. forcereload, or an empty m_CatList, replaces the snapshot with fresh wrappers
    ''' around the kernel catalogue nodes. Otherwise only the trees are rebuilt, so visibility
    ''' changes made to existing nodes still show.
    ''' </summary>
    Private Sub RefreshCatalogue(ByVal forcereload As Boolean)
        Dim i As Integer
        Dim j As Integer
        Dim lCollection As clsCollection
        Dim lCoGr As clsCollection
        Dim lColl As clsCollection
        Dim lProtColl As clsCollection
        Dim lKey As String
        Dim lX As Boolean
        Dim lText As String
        Dim lIconNr As Integer
        Dim lImage As Image
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer
        Dim lNamePath As String
        Dim lCatList As List(Of clsCatalogueItem)
        Dim lTypeNode As TreeNode
        Dim lGroupNode As TreeNode
        Dim lProt As QuaneVelProtocol
        Dim lNodeElements As ReadOnlyCollection(Of QuaneVelProtocol)
        Dim lProtID As String
        Dim lCoNode As TreeNode
        Dim lShowHidden As Boolean
        Dim lIconName As String
        Dim lTree As Windows.Forms.TreeView
        Dim lOldCatList As List(Of clsCatalogueItem)
        Dim lCatItem As clsCatalogueItem, _
            lNewCatItem As clsCatalogueItem, _
            lOldCatItem As clsCatalogueItem
        Dim lDescNode As IQuaneVelCatalogueNode

        Try
            PWDebug.TraceIn()

            lCatList = Nothing

            'Update the catalogue list
            SyncLock m_LockObject
                ' The first call after creation always loads, whatever forcereload says.
                If m_CatList Is Nothing Then forcereload = True
                If forcereload Then
                    lOldCatList = m_CatList
                    ' In catalogue mode every node is subscribed to SetVisibleEvent. The old
                    ' subscriptions are removed before the list is replaced, so a dropped
                    ' wrapper's node no longer keeps this control attached.
                    If lOldCatList IsNot Nothing Then
                        If m_Mode = enumCtrlMode.catalogue Then
                            For Each lCatItem In lOldCatList
                                RemoveHandler lCatItem.Node.SetVisibleEvent, AddressOf CatalogueNode_OnVisible
                            Next lCatItem
                        End If
                    End If

                    m_CatList = New List(Of clsCatalogueItem)
                    For Each lDescNode In m_SOLRIREL.Catalogue.Collection
                        m_CatList.Add(New clsCatalogueItem(lDescNode))
                        If m_Mode = enumCtrlMode.catalogue Then
                            AddHandler lDescNode.SetVisibleEvent, AddressOf CatalogueNode_OnVisible
                        End If
                    Next lDescNode

                    ' In administration mode, pending check edits move to the new wrappers by node
                    ' Id. A reload from a scan then keeps choices that OK has not applied yet.
                    ' Nodes that are new to the catalogue keep their initial Checked state.
                    If m_Mode = enumCtrlMode.catalogueadmin Then
                        If lOldCatList IsNot Nothing Then
                            For Each lNewCatItem In m_CatList
                                For Each lOldCatItem In lOldCatList
                                    If lOldCatItem.Node.Id = lNewCatItem.Node.Id Then
                                        lNewCatItem.Checked = lOldCatItem.Checked
                                        Exit For
                                    End If
                                Next lOldCatItem
                            Next lNewCatItem
                        End If
                    End If
                End If
                ' The trees are built from this local reference outside the lock, so a concurrent
                ' reload that swaps m_CatList does not change the list part way through.
                lCatList = m_CatList
            End SyncLock

            ' Removes the vendor icons added by the previous rebuild. Only the seven fixed images
            ' stay, and new vendor icons are appended from index 7 on.
            With imgTree.Images
                While .Count > CMAXIMAGE
                    .RemoveAt(CMAXIMAGE)
                End While
            End With

            'Store the path for the tree
            lTree = GetActivatedTree()
            lNamePath = ""
            If Not IsNothing(lTree) Then
                If Not IsNothing(lTree.SelectedNode) Then
                    ' Walks from the selected node up to the root and builds a path of
                    ' vbCr-separated segments. Fixed type nodes and the root are stored by their
                    ' Tag number; vendor, group and protocol nodes are stored by their text. Every
                    ' segment ends with a delimiter.
                    lTypeNode = lTree.SelectedNode
                    i = 0
                    While Not IsNothing(lTypeNode)
                        Select Case CType(lTypeNode.Tag, Integer)
                            Case CTYPE_INTERFACE, CTYPE_DEVICE, CTYPE_GATEWAY, CTYPE_BLOCK, CTYPE_ROOT
                                ' For example, a device type node below vendor "V" gives "7" &
                                ' vbCr & "V" & vbCr & "1" & vbCr. Split in SelectNode, that is
                                ' "7", "V", "1" and a final empty segment.
                                lNamePath = CType(lTypeNode.Tag, String) & CNODE_PATH_DELIMITER & lNamePath
                            Case Else
                                lNamePath = lTypeNode.Text & CNODE_PATH_DELIMITER & lNamePath
                        End Select
                        i += 1
                        lTypeNode = lTypeNode.Parent
                    End While
                End If
            End If
            ' Hidden catalogue nodes count only when the option is on and the user is an
            ' administrator. Private nodes are left out of every tree either way.
            lShowHidden = (m_ShowHidden And m_UserFlags(4))

            '#-------------------------------------------
            'Create tree view - sorted by devicetype
            '-------------------------------------------
            treeTyp.Sorted = True
            treeTyp.SuspendLayout()
            ' Updates held while the tree is cleared: Mono scrolls the window for each node that Clear
            ' collapses and can wait there forever for the X server's expose event.
            treeTyp.BeginUpdate()

            With treeTyp.Nodes
                .Clear()
                treeTyp.EndUpdate()
                'Insert "all devices" node 
                lCoNode = .Add(m_AllDevicesStr)
                With lCoNode
                    .ImageIndex = CROOT
                    .SelectedImageIndex = CROOT
                    .Tag = CTYPE_ROOT
                End With

                With lCoNode.Nodes
                    'Loop Driver, Devices, Gateways
                    ' number of drivers, devices and gateways
                    l = 0 'Treiber
                    m = 0 'Geraete
                    n = 0 'Gateways
                    ' A node with required and supported protocols counts as a gateway. One with
                    ' only required protocols counts as a device, and one with only supported
                    ' protocols counts as a driver. A node with neither is not counted.
                    For Each lCatItem In lCatList
                        lDescNode = lCatItem.Node
                        'Determine protocol
                        If Not lDescNode.PrivateNode And _
                           (lDescNode.Visible Or lShowHidden) Then
                            If lDescNode.RequiredProtocols.Count > 0 Then
                                If lDescNode.SupportedProtocols.Count > 0 Then
                                    n += 1
                                Else
                                    m += 1
                                End If
                            Else
                                If lDescNode.SupportedProtocols.Count > 0 Then
                                    l += 1
                                End If
                            End If
                            ' Only whether each count is above zero matters, so the scan stops
                            ' once all three kinds have been seen.
                            If (l > 0) And (m > 0) And (n > 0) Then Exit For
                        End If
                    Next lCatItem
                    'Create type nodes
                    'Treiber
                    If l > 0 Then
                        ' A type node is created only for kinds that occur, so a catalogue without
                        ' gateways shows no gateway node.
                        lTypeNode = .Add(m_DriverStr)
                        With lTypeNode
                            .ImageIndex = CINTERFACE
                            .SelectedImageIndex = CINTERFACE
                            .Tag = CTYPE_INTERFACE
                        End With
                    End If
                    '______________________________________________________________________

                    'Gateways
                    If n > 0 Then
                        lTypeNode = .Add(m_GatewayStr)
                        With lTypeNode
                            .ImageIndex = CGATEWAY
                            .SelectedImageIndex = CGATEWAY
                            .Tag = CTYPE_GATEWAY
                        End With
                    End If
                    '______________________________________________________________________
                    'Geraete
                    If m > 0 Then
                        lTypeNode = .Add(m_DeviceStr)
                        With lTypeNode
                            .ImageIndex = CDEVICE
                            .SelectedImageIndex = CDEVICE
                            .Tag = CTYPE_DEVICE
                        End With
                    End If
                End With
                'Expand
                lCoNode.Expand()
            End With
            treeTyp.ResumeLayout(False)

            '#-------------------------------------------
            'Create tree view - sorted by vendor
            '-------------------------------------------
            treeCompany.Sorted = True
            treeCompany.SuspendLayout()
            treeCompany.BeginUpdate()

            With treeCompany.Nodes
                .Clear()
                treeCompany.EndUpdate()
                'Insert "all devices" node 
                lCollection = New clsCollection
                lCoNode = .Add(m_AllDevicesStr)

                With lCoNode
                    .ImageIndex = CROOT
                    .SelectedImageIndex = CROOT
                    .Tag = CTYPE_ROOT
                End With

                With lCoNode.Nodes
                    'Loop Companies
                    For i = 0 To lCatList.Count - 1
                        ' An indexed loop is used here because the inner loop below needs the
                        ' current position to start from.
                        lDescNode = lCatList(i).Node

                        'is the node visible
                        If Not (lDescNode.PrivateNode) And _
                           (lDescNode.Visible Or lShowHidden) Then
                            'Add vendors
                            lX = lCollection.Add(lDescNode.Vendor, lDescNode.Vendor, Nothing, Nothing)
                            'Double entry?
                            If lX Then
                                ' A node is created only when Add succeeds for the vendor key. The
                                ' code treats that as the first visible item of this vendor, so
                                ' each vendor gets one node.
                                lText = lDescNode.Vendor
                                lTypeNode = .Add(lText)
                                ' Vendor icons are looked up by vendor name in the VENDORICONS
                                ' section of ICONS\ICONS.INI below the application path. The path
                                ' is built by plain concatenation, so QuaneVel.Path must end with
                                ' a separator. A missing entry or a file that fails to load falls
                                ' back to the CQUANEVEL image.
                                lIconName = clsInifile.GetSettingIni(m_Source.QuaneVel.Path & "ICONS\ICONS.INI", "VENDORICONS", lDescNode.Vendor, "")
                                If lIconName <> "" Then
                                    Try
                                        ' The pixels are copied into a new Bitmap and the loaded
                                        ' image is disposed at once. An Image from FromFile keeps
                                        ' its file locked for its whole lifetime, and the copy
                                        ' avoids that.
                                        Using lFileImage As Image = Image.FromFile(m_Source.QuaneVel.Path & "ICONS\" & lIconName)
                                            lImage = New Bitmap(lFileImage)
                                        End Using
                                        imgTree.Images.Add(lImage)
                                        ' The icon was just appended, so its index is Count - 1;
                                        ' after the trim above that is 7 for the first vendor
                                        ' icon.
                                        lIconNr = imgTree.Images.Count - 1
                                    Catch ex As Exception
                                        lIconNr = CQUANEVEL
                                    End Try
                                Else
                                    lIconNr = CQUANEVEL
                                End If
                                With lTypeNode
                                    .ImageIndex = lIconNr
                                    .SelectedImageIndex = lIconNr
                                    .Tag = CTYPE_COMPANY
                                End With

                                'Driver, Devices, Gateways
                                lGroupNode = lTypeNode 'ClassNode
                                lCoGr = New clsCollection
                                lProtColl = New clsCollection

                                ' number of drivers, devices and gateways
                                l = 0 'Treiber
                                m = 0 'Geraete
                                n = 0 'Gateways
                                ' Starts at the current item, taken as the first item of this
                                ' vendor, and counts drivers, devices and gateways of the same
                                ' vendor with the same rules as in the type tree. It also stops
                                ' early once all three have been seen.
                                For j = i To lCatList.Count - 1
                                    lDescNode = lCatList(j).Node
                                    'Same vendor than before?
                                    If lDescNode.Vendor = lText Then
                                        lCoGr.Add(lDescNode.Group, lDescNode.Group, Nothing, Nothing)
                                        lColl = New clsCollection
                                        'Required protocols
                                        lNodeElements = lDescNode.RequiredProtocols
                                        For k = 0 To lNodeElements.Count - 1
                                            lProtID = lNodeElements(k).Name
                                            lProtColl.Add(lNodeElements(k), lProtID, Nothing, Nothing)
                                        Next k
                                        'Supported protocols
                                        lNodeElements = lDescNode.SupportedProtocols
                                        For k = 0 To lNodeElements.Count - 1
                                            lProtID = lNodeElements(k).Name
                                            lProtColl.Add(lNodeElements(k), lProtID, Nothing, Nothing)
                                        Next k
                                        'Determine protocol
                                        If lDescNode.RequiredProtocols.Count > 0 Then
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                n += 1
                                            Else
                                                m += 1
                                            End If
                                        Else
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                l += 1
                                            End If
                                        End If
                                        If (l > 0) And (m > 0) And (n > 0) Then Exit For
                                    End If
                                Next j
                                'Create type nodes
                                With lGroupNode.Nodes
                                    'Treiber
                                    If l > 0 Then
                                        lTypeNode = .Add(m_DriverStr)
                                        With lTypeNode
                                            .ImageIndex = CINTERFACE
                                            .SelectedImageIndex = CINTERFACE
                                            .Tag = CTYPE_INTERFACE
                                        End With
                                    End If
                                    '______________________________________________________________________
                                    'Gateways
                                    If n > 0 Then
                                        lTypeNode = .Add(m_GatewayStr)
                                        With lTypeNode
                                            .ImageIndex = CGATEWAY
                                            .SelectedImageIndex = CGATEWAY
                                            .Tag = CTYPE_GATEWAY
                                        End With
                                    End If
                                    '______________________________________________________________________
                                    'Geraete
                                    If m > 0 Then
                                        lTypeNode = .Add(m_DeviceStr)
                                        With lTypeNode
                                            .ImageIndex = CDEVICE
                                            .SelectedImageIndex = CDEVICE
                                            .Tag = CTYPE_DEVICE
                                        End With
                                    End If
                                End With
                            End If
                        End If
                    Next i
                End With
                'Expand
                lCoNode.Expand()
            End With
            treeCompany.ResumeLayout(False)

            '#-------------------------------------------
            'Create tree view - sorted by protocol
            '-------------------------------------------
            treeProtocoll.Sorted = True
            treeProtocoll.SuspendLayout()
            treeProtocoll.BeginUpdate()

            With treeProtocoll.Nodes
                .Clear()
                treeProtocoll.EndUpdate()
                ' Collects the protocols of all visible, non-private nodes, keyed by protocol Id.
                ' Each collected entry then becomes one protocol node, even when two protocols
                ' share a name.
                lColl = New clsCollection
                'Insert "all devices" node 
                lCoNode = .Add(m_AllDevicesStr)
                With lCoNode
                    .ImageIndex = CROOT
                    .SelectedImageIndex = CROOT
                    .Tag = CTYPE_ROOT
                End With

                With lCoNode.Nodes
                    'Loop Protocols
                    For Each lCatItem In lCatList
                        lDescNode = lCatItem.Node
                        If Not (lDescNode.PrivateNode) And _
                           (lDescNode.Visible Or lShowHidden) Then
                            For Each lProt In lDescNode.RequiredProtocols
                                lColl.Add(lProt, lProt.Id, Nothing, Nothing)
                            Next lProt
                            For Each lProt In lDescNode.SupportedProtocols
                                lColl.Add(lProt, lProt.Id, Nothing, Nothing)
                            Next lProt
                        End If
                    Next lCatItem

                    'Existing protocols, type nodes
                    m_ColProt = New clsCollection
                    ' Filled in the same order as the protocol nodes are added. With the tree
                    ' sorted, this order is only the insertion order, and GetProtocolIdForTreeNode
                    ' depends on it for protocols that share a name.
                    For i = 1 To lColl.Count
                        lProt = lColl.Item(i)
                        m_ColProt.Add(lProt.Name, lProt.Id, Nothing, Nothing)
                        'Add protocol
                        lTypeNode = .Add(lProt.Name)
                        With lTypeNode
                            .ImageIndex = CGROUP
                            .SelectedImageIndex = CGROUP
                            .Tag = CTYPE_PROTOCOL
                        End With
                        lGroupNode = lTypeNode
                        l = 0 'Treiber
                        m = 0 'Geraete
                        n = 0 'Gateways
                        ' Counts, over the whole list, the nodes that use this protocol. A node
                        ' that requires it is a gateway if it also supports any protocol,
                        ' otherwise a device. A node that only supports it is a gateway if it
                        ' requires any other protocol, otherwise a driver.
                        For Each lCatItem In lCatList
                            lDescNode = lCatItem.Node
                            lX = False
                            'Try required protocols
                            For k = 0 To lDescNode.RequiredProtocols.Count - 1
                                If lProt.Id = lDescNode.RequiredProtocols(k).Id Then
                                    lX = True
                                    Exit For
                                End If
                            Next k

                            If lX Then
                                If lDescNode.SupportedProtocols.Count > 0 Then
                                    n += 1
                                Else
                                    m += 1
                                End If
                            End If

                            'Check supported protocols if no required protocol available
                            If lDescNode.RequiredProtocols.Count = 0 Or _
                               Not lX Then
                                ' Reached for nodes that do not require this protocol. A node that
                                ' requires it and also supports it is counted only once, above.
                                For k = 0 To lDescNode.SupportedProtocols.Count - 1
                                    If lProt.Id = lDescNode.SupportedProtocols(k).Id Then
                                        If lDescNode.RequiredProtocols.Count > 0 Then
                                            n += 1
                                        Else
                                            l += 1
                                        End If
                                        Exit For
                                    End If
                                Next k
                            End If
                        Next lCatItem
                        'Create type nodes
                        With lGroupNode.Nodes
                            'Treiber
                            If l > 0 Then
                                lTypeNode = .Add(m_DriverStr)
                                With lTypeNode
                                    .ImageIndex = CINTERFACE
                                    .SelectedImageIndex = CINTERFACE
                                    .Tag = CTYPE_INTERFACE
                                End With
                            End If
                            'Gateways
                            If n > 0 Then
                                lTypeNode = .Add(m_GatewayStr)
                                With lTypeNode
                                    .ImageIndex = CGATEWAY
                                    .SelectedImageIndex = CGATEWAY
                                    .Tag = CTYPE_GATEWAY
                                End With
                            End If
                            'Geraete
                            If m > 0 Then
                                lTypeNode = .Add(m_DeviceStr)
                                With lTypeNode
                                    .ImageIndex = CDEVICE
                                    .SelectedImageIndex = CDEVICE
                                    .Tag = CTYPE_DEVICE
                                End With
                            End If
                        End With

                    Next i
                End With
                'Expand
                lCoNode.Expand()
            End With
            treeProtocoll.ResumeLayout(False)

            '#-------------------------------------------
            'Create tree view - sorted by manufacturer group
            '-------------------------------------------
            treeGroup.Sorted = True
            treeGroup.SuspendLayout()
            treeGroup.BeginUpdate()

            With treeGroup.Nodes
                .Clear()
                treeGroup.EndUpdate()
                'Insert "all devices" node 
                lCoGr = New clsCollection
                lCoNode = .Add(m_AllDevicesStr)

                With lCoNode
                    .ImageIndex = CROOT
                    .SelectedImageIndex = CROOT
                    .Tag = CTYPE_ROOT
                End With

                With lCoNode.Nodes
                    'Loop groups
                    For Each lCatItem In lCatList
                        lDescNode = lCatItem.Node
                        If Not lDescNode.PrivateNode And _
                           (lDescNode.Visible Or lShowHidden) Then

                            ' Groups are keyed by name. As with vendors, a node is created only
                            ' when Add accepts the key.
                            lX = lCoGr.Add(lDescNode.Group, lDescNode.Group, Nothing, Nothing)
                            'Double entry?
                            If lX Then
                                lKey = lDescNode.Group
                                lTypeNode = .Add(lKey)
                                With lTypeNode
                                    .ImageIndex = CGROUP
                                    .SelectedImageIndex = CGROUP
                                    .Tag = CTYPE_GROUP
                                End With
                                lGroupNode = lTypeNode
                                'Vendor with multible entry into groups
                                'Driver, Devices, Gateways 
                                ' number of drivers, devices and gateways
                                l = 0 'Treiber
                                m = 0 'Geraete
                                n = 0 'Gateways
                                ' Scans the whole list, since items of a group can appear anywhere
                                ' in it.
                                For j = 0 To lCatList.Count - 1
                                    lDescNode = lCatList(j).Node
                                    'Same group than before?
                                    If lDescNode.Group = lKey Then
                                        'Determine protocol
                                        If lDescNode.RequiredProtocols.Count > 0 Then
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                n += 1
                                            Else
                                                m += 1
                                            End If
                                        Else
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                l += 1
                                            End If
                                        End If
                                        If (l > 0) And (m > 0) And (n > 0) Then Exit For
                                    End If
                                Next j
                                'Create type nodes
                                With lGroupNode.Nodes
                                    'Treiber
                                    If l > 0 Then
                                        lTypeNode = .Add(m_DriverStr)
                                        With lTypeNode
                                            .ImageIndex = CINTERFACE
                                            .SelectedImageIndex = CINTERFACE
                                            .Tag = CTYPE_INTERFACE
                                        End With
                                    End If
                                    'Gateways
                                    If n > 0 Then
                                        lTypeNode = .Add(m_GatewayStr)
                                        With lTypeNode
                                            .ImageIndex = CGATEWAY
                                            .SelectedImageIndex = CGATEWAY
                                            .Tag = CTYPE_GATEWAY
                                        End With
                                    End If
                                    'Geraete
                                    If m > 0 Then
                                        lTypeNode = .Add(m_DeviceStr)
                                        With lTypeNode
                                            .ImageIndex = CDEVICE
                                            .SelectedImageIndex = CDEVICE
                                            .Tag = CTYPE_DEVICE
                                        End With
                                    End If
                                End With
                            End If
                        End If
                    Next lCatItem
                End With
                'Expand
                lCoNode.Expand()
            End With
            treeGroup.ResumeLayout(False)

            ' The add and scan dialogs always open on the type tree, so the saved path is looked
            ' up in that tree.
            Select Case m_Mode
                Case enumCtrlMode.scan, enumCtrlMode.addcatalogue
                    tabSort.SelectedTab = TabPageTyp
            End Select

            ' Cleared before SelectNode changes the selection. Tree_AfterSelect, raised by that
            ' change, then does not start another rebuild.
            m_bDirty = False

            ' When the earlier path no longer exists, for example because a vendor disappeared,
            ' the empty path selects the root of the active tree instead.
            If Not SelectNode(lNamePath) Then SelectNode("")

            ' Puts the kernel's selected catalogue node back into the refilled list without
            ' raising a new selection request.
            m_BlockSelectedNode = True
            ctrlDeviceList.SelectedItem = m_SOLRIREL.SelectedCatalogueNode
            m_BlockSelectedNode = False

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows a vbCr-separated path from the root of the active tree. A numeric segment matches a
    ''' child by Tag, a text segment by its text, and an empty segment keeps the current node. The
    ''' node reached is selected and the list is refilled. The result is False when a segment has no
    ''' match, in which case the selection becomes Nothing.
    ''' </summary>
    Private Function SelectNode(ByVal path As String) As Boolean
        Dim lName As String
        Dim lType As Integer
        Dim lFound As Boolean = False
        Dim lTree As TreeView
        Dim lNode As TreeNode
        Dim lPath() As String
        Dim l As Integer

        Try
            PWDebug.TraceIn()

            lFound = False
            lTree = GetActivatedTree()

            If lTree.GetNodeCount(False) > 0 Then
                'Get path
                lPath = path.Split(CNODE_PATH_DELIMITER)
                ' Every tree has exactly one root, the "all devices" node, so the walk starts
                ' there. The leading root segment "7" is skipped below.
                lNode = lTree.Nodes(0)

                For l = 0 To lPath.Length - 1
                    ' Vendor or group names that consist of digits are also taken as type numbers;
                    ' they then match no type node and the lookup fails.
                    If IsNumeric(lPath(l)) Then
                        lType = Integer.Parse(lPath(l))
                        If lType <> CTYPE_ROOT Then
                            lNode = lNode.FirstNode
                            While Not IsNothing(lNode)
                                If CType(lNode.Tag, Integer) = lType Then
                                    Exit While
                                End If
                                lNode = lNode.NextNode
                            End While
                        End If
                    Else
                        lName = lPath(l)
                        ' The trailing delimiter of a stored path gives an empty last segment. The
                        ' empty path "" gives a single empty segment and so selects the root.
                        If lName.Length > 0 Then
                            lNode = lNode.FirstNode
                            While Not IsNothing(lNode)
                                If lNode.Text = lName Then
                                    Exit While
                                End If
                                lNode = lNode.NextNode
                            End While
                        End If
                    End If
                    'Try to go on with node
                    If IsNothing(lNode) Then Exit For
                Next l
                lFound = Not IsNothing(lNode)
                ' Assigned only when it differs, because each assignment raises AfterSelect and
                ' Tree_AfterSelect calls UpdateNode as well.
                If lTree.SelectedNode IsNot lNode Then lTree.SelectedNode = lNode
            End If

            ' Runs even when the selection did not change, so the list always matches the current
            ' filters after a call.
            UpdateNode(lTree)

            SelectNode = lFound
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Refills the device list from the snapshot according to the tree selection. The filters are
    ''' applied in order: visibility and privacy, the protocol node, vendor, group and type, and
    ''' finally compatibility with the selected project node. An empty result is passed on when the
    ''' tree has no selection or there is no snapshot.
    ''' </summary>
    Private Sub UpdateNode(ByVal tree As TreeView)
        Dim i As Integer
        Dim lCatList As List(Of clsCatalogueItem)
        Dim lCollection As List(Of clsCatalogueItem)
        Dim j As Integer
        Dim lNodeType As String
        Dim lNodeClass As String
        Dim lProtocol As Integer
        Dim lProtID As String
        Dim lFlag As Boolean
        Dim lShowHidden As Boolean
        Dim lNodeElements As ReadOnlyCollection(Of QuaneVelProtocol)
        Dim lType As Integer
        Dim lVisible As Boolean
        Dim lCatItem As clsCatalogueItem
        Dim lProt As QuaneVelProtocol
        Dim lReqProt As QuaneVelProtocol
        Dim lDescNode As IQuaneVelCatalogueNode

        Try
            PWDebug.TraceIn()

            i = 0
            lCollection = New List(Of clsCatalogueItem)

            'We need that to avoid errors
            SyncLock m_LockObject
                ' The selection is decoded and the list filtered while the lock is held, so
                ' m_CatList cannot be swapped during the pass.
                lCatList = m_CatList
                If Not tree.SelectedNode Is Nothing Then
                    If Not lCatList Is Nothing Then
                        'Get the protocol and visibiliy filter
                        lFlag = m_OnlyComatible
                        lShowHidden = (m_ShowHidden And m_UserFlags(4))
                        lNodeClass = ""
                        lNodeType = ""
                        lProtocol = -1
                        lProtID = ""
                        ' A snapshot of the cached project protocols. Nothing means no project
                        ' node is selected.
                        lNodeElements = m_SupoortedProtcol

                        'Does the node must be one of the type node
                        With tree.SelectedNode
                            ' The selected node and its parent give the filters. A vendor node
                            ' sets the vendor, a group node the group, a protocol node the
                            ' protocol Id, and a fixed type node the kind. At the root no filter
                            ' is set, so every visible node is listed.
                            lType = CType(.Tag, Integer)
                            If Not (.Parent Is Nothing) Then
                                'Get new type setting
                                Select Case CType(.Parent.Tag, Integer)
                                    Case CTYPE_ROOT
                                        If lType = CTYPE_COMPANY Then
                                            lNodeClass = .Text
                                        ElseIf lType = CTYPE_GROUP Then
                                            lNodeType = .Text
                                        ElseIf lType = CTYPE_PROTOCOL Then
                                            lProtID = GetProtocolIdForTreeNode(tree.SelectedNode)
                                        Else
                                            lProtocol = lType
                                        End If
                                    Case Else
                                        If lType = CTYPE_GROUP Then
                                            lNodeType = .Text
                                        ElseIf lType = CTYPE_PROTOCOL Then
                                            lProtID = GetProtocolIdForTreeNode(tree.SelectedNode)
                                        Else
                                            lProtocol = lType
                                        End If
                                        ' Below a vendor, group or protocol node, the parent adds
                                        ' its filter. For example, "Gerät(e)" under vendor "V"
                                        ' lists only the devices of V.
                                        If CType(.Parent.Tag, Integer) = CTYPE_COMPANY Then
                                            lNodeClass = .Parent.Text
                                        ElseIf CType(.Parent.Tag, Integer) = CTYPE_GROUP Then
                                            lNodeType = .Parent.Text
                                        ElseIf CType(.Parent.Tag, Integer) = CTYPE_PROTOCOL Then
                                            lProtID = GetProtocolIdForTreeNode(tree.SelectedNode.Parent)
                                        End If
                                End Select
                            End If
                        End With

                        'Loop all devices with the properties
                        i = lCatList.Count
                        ' i is set but not read by the filter; each item is checked independently.
                        For Each lCatItem In lCatList
                            lDescNode = lCatItem.Node
                            lVisible = (Not lDescNode.PrivateNode) AndAlso _
                                       (lDescNode.Visible OrElse lShowHidden)

                            ' filter devices that have no relation with the current project node.
                            If lVisible AndAlso lProtID <> "" Then
                                ' Protocol ids are compared case-insensitively, first among the
                                ' supported and then among the required protocols. A node that
                                ' lists the protocol either way stays.
                                lVisible = False
                                For j = 0 To lDescNode.SupportedProtocols.Count - 1
                                    If lProtID.Equals(lDescNode.SupportedProtocols(j).Id, System.StringComparison.InvariantCultureIgnoreCase) Then
                                        lVisible = True
                                        Exit For
                                    End If
                                Next

                                If lVisible = False Then
                                    For j = 0 To lDescNode.RequiredProtocols.Count - 1
                                        If lProtID.Equals(lDescNode.RequiredProtocols(j).Id, System.StringComparison.InvariantCultureIgnoreCase) Then
                                            lVisible = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If

                            'Check if device matches the given type node
                            If lVisible Then
                                lVisible = False
                                ' Vendors are compared case-insensitively, groups exactly as
                                ' stored.
                                If lNodeClass = "" OrElse String.Compare(lNodeClass, lDescNode.Vendor, True) = 0 Then
                                    If lNodeType = "" OrElse lNodeType = lDescNode.Group Then
                                        ' The kind comes from the same rules as the tree counts. A
                                        ' node with no protocols gets -1, and in that case the
                                        ' kind filter below lets it through.
                                        lType = -1
                                        If lDescNode.RequiredProtocols.Count > 0 Then
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                lType = CTYPE_GATEWAY
                                            Else
                                                lType = CTYPE_DEVICE
                                            End If
                                        Else
                                            If lDescNode.SupportedProtocols.Count > 0 Then
                                                lType = CTYPE_INTERFACE
                                            End If
                                        End If
                                        If lProtocol >= 0 And lType >= 0 Then
                                            If lType = lProtocol Then lVisible = True
                                        Else
                                            lVisible = True
                                        End If
                                    End If
                                End If
                            End If

                            'Is the device suiteable for
                            If lVisible Then
                                ' The add and scan dialogs always apply this; the catalogue
                                ' applies it only when the compatibility option is checked. With a
                                ' project node, an item stays only if one of its required
                                ' protocols matches a protocol the project node supports. Without
                                ' one, only items that require no protocol stay.
                                If m_Mode = enumCtrlMode.scan _
                                    OrElse m_Mode = enumCtrlMode.addcatalogue _
                                    OrElse lFlag Then
                                    If Not lNodeElements Is Nothing Then
                                        lVisible = False
                                        For Each lProt In lNodeElements
                                            For Each lReqProt In lDescNode.RequiredProtocols
                                                If lProt.Id = lReqProt.Id Then
                                                    lVisible = True
                                                    Exit For
                                                End If
                                            Next lReqProt
                                            If lVisible Then Exit For
                                        Next lProt
                                    Else
                                        lVisible = (lDescNode.RequiredProtocols.Count = 0)
                                    End If
                                End If
                            End If

                            If lVisible Then lCollection.Add(lCatItem)
                        Next lCatItem
                    End If
                End If
            End SyncLock

            ' Runs outside the lock, on the local result list.
            ctrlDeviceList.SetDeviceList(lCollection)
            SetTreeInfo(tree)

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the protocol Id of a protocol tree node by its name. It counts how many same-named
    ''' siblings come before this node, itself included, then returns the key of the entry with that
    ''' name at the same position in m_ColProt. With two nodes "P", the second one gives the second
    ''' "P" entry's Id. The result is "" when nothing matches.
    ''' </summary>
    Private Function GetProtocolIdForTreeNode(ByVal protNode As TreeNode) As String
        Dim i As Integer = 0

        For Each tempNode As TreeNode In protNode.Parent.Nodes
            If tempNode.Text = protNode.Text Then
                i += 1
                If tempNode Is protNode Then
                    Exit For
                End If
            End If
        Next

        ' m_ColProt is 1-based, like the loop that filled it.
        For j As Integer = 1 To m_ColProt.Count
            If CStr(m_ColProt.Item(j)) = protNode.Text Then
                i -= 1
                If i = 0 Then
                    Return m_ColProt.Key(j)
                End If
            End If
        Next

        Return ""
    End Function

#End Region

#Region " ctrlPWBase "

    ''' <summary>
    ''' The dialog modes map Enter and Escape to OK and Cancel on the parent form. Focus goes to the
    ''' list in every mode.
    ''' </summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            PWDebug.TraceIn()
            If m_Mode <> enumCtrlMode.catalogue Then
                ParentForm.AcceptButton = btOk
                ParentForm.CancelButton = btCancel
            End If
            ctrlDeviceList.Select()
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Only when the base class allows unloading are settings saved, catalogue nodes and kernel
    ''' events unhooked, and the shared catalogue reference cleared. Otherwise it returns False and
    ''' the control stays live.
    ''' </summary>
    Protected Overloads Overrides Function OnUnload() As Boolean
        Dim lCatItem As clsCatalogueItem

        OnUnload = False
        Try
            PWDebug.TraceIn()

            If MyBase.OnUnload() Then
                SaveSettings()

                ' unhooking events.
                SyncLock m_LockObject
                    ' Removes the visibility handlers added in catalogue mode. In other modes
                    ' nothing was subscribed, and removing an unsubscribed handler does nothing.
                    If m_CatList IsNot Nothing Then
                        For Each lCatItem In m_CatList
                            RemoveHandler lCatItem.Node.SetVisibleEvent, AddressOf CatalogueNode_OnVisible
                        Next
                    End If
                End SyncLock

                m_Source = Nothing

                ' reset on unload.
                If m_Mode = enumCtrlMode.catalogue Then
                    ' Only the catalogue instance clears the shared reference, so closing an
                    ' administration dialog does not detach the docked catalogue.
                    m_LoadedDeviceCatalog = Nothing
                End If

                RemoveHandler m_SOLRIREL.Action.ScanDeviceCatalogueEvent, AddressOf Action_ScanDeviceCatalogue
                RemoveHandler CType(m_SOLRIREL, IQuaneVelAction).NewProjectEvent, AddressOf Action_NewProject
                RemoveHandler m_SOLRIREL.SetSelectedCatalogueNodeEvent, AddressOf Kernel_OnSelectCatalogueNode
                RemoveHandler m_SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Kernel_SetSelectedProjectNodeEvent
                OnUnload = True
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Applies the control language to the main language helper and reloads texts and trees. From
    ''' the second language change on, the device list control is rebuilt as well.
    ''' </summary>
    Protected Overloads Overrides Sub OnLanguage()
        Try
            PWDebug.TraceIn()
            MyBase.OnLanguage()

            m_Source.MainLanguage.SetLanguageLcid(Me.Language, False)
            SetLanguage(True)

            'Update tree
            If m_CurrentLCID <> 0 Then
                ' replace device list control.
                pnlList.SuspendLayout()
                ' The layout is saved before the old list is disposed and restored into the new
                ' one, so column settings survive the swap.
                Dim lLayoutPath As String = Combine(m_Section, GetSettingsSectionName(), ctrlDeviceList.Name)
                ctrlDeviceList.SaveLayout(lLayoutPath)
                pnlList.Controls.Remove(ctrlDeviceList)
                ctrlDeviceList.Dispose()
                ' Assigning a new instance to this WithEvents field moves the Handles-based
                ' ItemCountChanged handler to it. The other four handlers are attached by hand, as
                ' in the constructor.
                ctrlDeviceList = New PWUtil.Catalogue.Controls.ctrlDeviceList()
                ctrlDeviceList.Name = "ctrlDeviceList"
                ctrlDeviceList.Dock = DockStyle.Fill
                AddHandler ctrlDeviceList.ItemSelected, AddressOf ctrlDeviceList_ItemSelected
                AddHandler ctrlDeviceList.ItemDblClicked, AddressOf ctrlDeviceList_ItemDblClicked
                AddHandler ctrlDeviceList.ItemCheckedChanged, AddressOf ctrlDeviceList_ItemCheckedChanged
                AddHandler ctrlDeviceList.ItemShowContextMenu, AddressOf ctrlDeviceList_ItemShowContextMenu
                ' A fresh list needs the mode, add rights and language again before it is filled.
                ctrlDeviceList.SetMode(m_Mode, m_UserFlags(3))
                ctrlDeviceList.SetLanguage(m_Language)
                ctrlDeviceList.RestoreLayout(lLayoutPath)
                pnlList.Controls.Add(ctrlDeviceList)
                pnlList.ResumeLayout()

                UpdateNode(GetActivatedTree)
            End If
            ' Set after the check, so the first call only records the language and does not
            ' replace the list created by the designer.
            m_CurrentLCID = Language

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The loaded tree width is applied once, when the parent first changes visibility, rather than
    ''' on every show.
    ''' </summary>
    Protected Overrides Sub OnParentVisibleChanged(ByVal e As System.EventArgs)
        Try
            PWDebug.TraceIn()

            MyBase.OnParentVisibleChanged(e)

            If Me.m_TrewViewWidthInit Then
                m_TrewViewWidthInit = False
                UpdateTreeView()
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each mode reports its own fixed descriptor Id; every mode other than the three dialogs falls
    ''' to the catalogue Id.
    ''' </summary>
    Protected Overrides ReadOnly Property IQuaneVelDescriptor_Id() As String
        Get
            Select Case m_Mode
                Case enumCtrlMode.addcatalogue
                    Return "{2B9452B1-1C0B-4836-8E30-DA78F9175F59}"
                Case enumCtrlMode.scan
                    Return "{1BD0A45A-5983-4c56-B1A8-74795FA37088}"
                Case enumCtrlMode.catalogueadmin
                    Return "{4EFCDD6B-1DF9-4EE6-8040-BD733F7CA97A}"
                Case Else
                    Return "{BE1C0D03-51CB-4727-8CE7-3ABE197A13A2}"
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property IQuaneVelInfomation_Name() As String
        Get
            Return m_NameStr
        End Get
    End Property

#End Region ' ctrlPWBase 

#Region " ctrlDeviceCatalogue "

    ''' <summary>
    ''' May be raised off the UI thread. BeginInvoke queues a forced reload on the control's thread,
    ''' so a scanned catalogue replaces the snapshot.
    ''' </summary>
    Private Sub Action_ScanDeviceCatalogue( _
                                    ByVal sender As Object, _
                                    ByVal e As QuaneVelEventActionBaseArgs _
                                    )
        Try
            PWDebug.TraceIn()
            BeginInvoke(New Action(Of Boolean)(AddressOf RefreshCatalogue), True)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns when the handle does not exist yet, since BeginInvoke needs one. Off the UI thread
    ''' it queues itself again with the same arguments and returns. On the UI thread it clears the
    ''' list filter.
    ''' </summary>
    Private Sub Action_NewProject(ByVal sender As Object, ByVal e As QuaneVelEventActionBaseArgs)
        Try
            If Not IsHandleCreated Then Exit Sub

            If InvokeRequired Then
                BeginInvoke(New Action(Of Object, QuaneVelEventActionBaseArgs)(AddressOf Action_NewProject), sender, e)
                Return
            End If

            ctrlDeviceList.ResetFilter()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the control once the base class reports success. It takes the kernel and registry
    ''' path from the add-in, derives the role flags and mode, loads settings, creates the language
    ''' helper, subscribes to kernel events, shows or hides panels for the mode and caches the
    ''' project protocols. It returns False when the base fails or an exception is caught.
    ''' </summary>
    Protected Overrides Function OnInitialized() As Boolean
        Dim lUiTypInfo As String

        OnInitialized = False
        Try
            PWDebug.TraceIn()

            If MyBase.OnInitialized() Then
                ' Check if an extra type was passed
                lUiTypInfo = ""
                ' Anything other than one of the three marker strings, including a non-string
                ' UiTypInfo, gives catalogue mode.
                If TypeOf UiTypInfo Is String Then
                    lUiTypInfo = CType(UiTypInfo, String)
                End If

                '_______________________________
                'Init the local source object
                m_Source = CType(Source, clsAddin)

                m_SOLRIREL = m_Source.PWPOUiKernel.QuaneVelKernel
                m_Section = m_Source.PWPOUiKernel.SystemInformation.CurrentUserRegistryPath
                ' Evaluate the user role.
                m_UserFlags(0) = (m_SOLRIREL.UserRole >= QuaneVelEnumUserRole.ID_USER_OBSERVER)
                ' The roles are compared as ordered values, so each flag is also true for every
                ' higher role.
                m_UserFlags(1) = (m_SOLRIREL.UserRole >= QuaneVelEnumUserRole.ID_USER_OPERATOR)
                m_UserFlags(2) = (m_SOLRIREL.UserRole >= QuaneVelEnumUserRole.ID_USER_MAINTENANCE)
                m_UserFlags(3) = (m_SOLRIREL.UserRole >= QuaneVelEnumUserRole.ID_USER_PLANNINGENGINEER)
                m_UserFlags(4) = (m_SOLRIREL.UserRole >= QuaneVelEnumUserRole.ID_USER_ADMINISTRATOR)


                ' Set the mode.
                Select Case lUiTypInfo
                    Case "####ADDDEVICE####"
                        m_Mode = enumCtrlMode.addcatalogue
                    Case "####ADDDEVICETOPOLOGYSCAN####"
                        m_Mode = enumCtrlMode.scan
                    Case "####CATALOGUEADMIN####"
                        m_Mode = enumCtrlMode.catalogueadmin
                    Case Else
                        m_Mode = enumCtrlMode.catalogue

                        ' Only the catalogue instance registers itself. A later catalogue instance
                        ' replaces the earlier reference.
                        m_LoadedDeviceCatalog = Me
                End Select

                With ctrlDeviceList
                    .SetMode(m_Mode, m_UserFlags(3))
                End With

                ' LoadSettings needs m_Section and m_Mode, which are set above, and restores the
                ' list layout after SetMode.
                LoadSettings()

                m_Language = New clsControlLanguageHelper(m_Source.MainLanguage, Me, ToolTip)

                ' Unhooked in OnUnload; without that the kernel would keep calling into a disposed
                ' control.
                AddHandler CType(m_SOLRIREL, IQuaneVelAction).ScanDeviceCatalogueEvent, AddressOf Action_ScanDeviceCatalogue
                AddHandler CType(m_SOLRIREL, IQuaneVelAction).NewProjectEvent, AddressOf Action_NewProject
                AddHandler m_SOLRIREL.SetSelectedCatalogueNodeEvent, AddressOf Kernel_OnSelectCatalogueNode
                AddHandler m_SOLRIREL.SetSelectedProjectNodeEvent, AddressOf Kernel_SetSelectedProjectNodeEvent

                chkOnlyCompatibleDevices.Visible = m_Mode = enumCtrlMode.catalogue
                ' The hidden-devices option is offered only to administrators, in line with the
                ' m_UserFlags(4) check in the filters.
                pnlShowHidden.Visible = m_UserFlags(4)

                pnlButtons.Visible = m_Mode <> enumCtrlMode.catalogue

                lblModule.Visible = m_Mode <> enumCtrlMode.catalogueadmin
                lblDesc.Visible = m_Mode <> enumCtrlMode.catalogueadmin

                btCheck.Visible = m_Mode = enumCtrlMode.catalogueadmin
                btUncheck.Visible = m_Mode = enumCtrlMode.catalogueadmin
                btCheckAll.Visible = m_Mode = enumCtrlMode.catalogueadmin
                btUncheckAll.Visible = m_Mode = enumCtrlMode.catalogueadmin

                pnlDesc.Visible = m_Mode = enumCtrlMode.addcatalogue Or m_Mode = enumCtrlMode.scan
                pnlModule.Visible = m_Mode <> enumCtrlMode.catalogue

                ' The administration panel is 49 pixels tall, the others 56.
                pnlModule.Height = IIf(m_Mode = enumCtrlMode.catalogueadmin, BOTTOMAREA_ADMIN_HEIGHT, BOTTOMAREA_NORMAL_HEIGHT)

                ' Caches the protocols of the project node selected at load time, so the first
                ' filtering already knows them.
                SetSelectedProjectNode()

                OnInitialized = True
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Ignored once the control is disposed or has no handle. Off the UI thread it queues itself,
    ''' so SetSelectedProjectNode always runs on the control's thread.
    ''' </summary>
    Private Sub Kernel_SetSelectedProjectNodeEvent(ByVal sender As Object, ByVal e As QuaneVelEventActionProjectNodeArgs)
        Try
            PWDebug.TraceIn()

            If Not IsDisposed AndAlso Me.IsHandleCreated Then
                If InvokeRequired Then
                    BeginInvoke(New EventHandler(Of QuaneVelEventActionProjectNodeArgs)(AddressOf Kernel_SetSelectedProjectNodeEvent), sender, e)
                Else
                    SetSelectedProjectNode()
                End If
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marshalled in the same way. On the UI thread it first rebuilds the trees if visibility
    ''' changed, then mirrors the kernel's selection in the list with the echo blocked.
    ''' </summary>
    Private Sub Kernel_OnSelectCatalogueNode( _
                                    ByVal sender As Object, _
                                    ByVal e As QuaneVelEventActionCatalogueNodeArgs _
                                    )
        Try
            PWDebug.TraceIn()

            If Not IsDisposed AndAlso Me.IsHandleCreated Then
                If InvokeRequired Then
                    BeginInvoke(New EventHandler(Of QuaneVelEventActionCatalogueNodeArgs)(AddressOf Kernel_OnSelectCatalogueNode), sender, e)
                Else
                    If m_bDirty Then
                        RefreshCatalogue(False)
                    End If

                    m_BlockSelectedNode = True
                    ctrlDeviceList.SelectedItem = m_SOLRIREL.SelectedCatalogueNode
                    m_BlockSelectedNode = False
                End If
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only marks the trees as outdated. Several visibility changes, such as an administration OK
    ''' that changes many nodes, cause a single rebuild later.
    ''' </summary>
    Public Sub CatalogueNode_OnVisible( _
                                    ByVal sender As Object, _
                                    ByVal e As QuaneVelEventActionBaseArgs _
                                    )
        Try
            PWDebug.TraceIn()
            m_bDirty = True
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the "(shown/all DTMs)" counts in the path label current when the list itself changes
    ''' its item count.
    ''' </summary>
    Private Sub ctrlDeviceList_ItemCountChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrlDeviceList.ItemCountChanged
        Try
            PWDebug.TraceIn()
            SetTreeInfo(GetActivatedTree)
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a user selection to the kernel in catalogue mode only, and only when it differs
    ''' from the kernel's selection, so the kernel's reply cannot loop back. In every mode it
    ''' updates the description label and enables the check buttons when an item is selected.
    ''' </summary>
    Private Sub ctrlDeviceList_ItemSelected(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As IQuaneVelCatalogueNode
        Try
            PWDebug.TraceIn()
            item = ctrlDeviceList.SelectedItem
            If Not m_BlockSelectedNode Then
                Select Case m_Mode
                    Case enumCtrlMode.catalogue
                        If Not m_SOLRIREL.SelectedCatalogueNode Is item Then
                            m_SOLRIREL.BeginSetSelectedCatalogueNode(clsGuid.GetGuid(), item, Nothing, Nothing)
                        End If
                End Select
            End If

            If lblModule.Visible Then
                If item Is Nothing Then
                    lblModule.Text = m_NoDevicesStr
                Else
                    lblModule.Text = item.Description
                End If
            End If

            btCheck.Enabled = item IsNot Nothing
            btUncheck.Enabled = item IsNot Nothing
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With an item selected, a double-click acts as OK in the add and scan dialogs. In the
    ''' catalogue it queues AddNode, which runs after the click handling has finished and still
    ''' needs planning rights.
    ''' </summary>
    Private Sub ctrlDeviceList_ItemDblClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            PWDebug.TraceIn()
            If ctrlDeviceList.SelectedItem IsNot Nothing Then
                Select Case m_Mode
                    Case enumCtrlMode.scan, enumCtrlMode.addcatalogue
                        btOk_Click(sender, e)
                    Case enumCtrlMode.catalogue
                        BeginInvoke(New Action(Of IQuaneVelCatalogueNode)(AddressOf AddNode), ctrlDeviceList.SelectedItem)
                End Select
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Every check change in the list marks the administration edits as pending for btOk_Click.
    ''' </summary>
    Private Sub ctrlDeviceList_ItemCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_CatalogChanged = True
    End Sub

    ''' <summary>
    ''' Only the catalogue shows this menu, with "Info" and "Add" items for the selected item. Info
    ''' is enabled only when the item can return a properties user interface. Add follows the same
    ''' protocol rules as the compatibility filter.
    ''' </summary>
    Private Sub ctrlDeviceList_ItemShowContextMenu(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim item As IQuaneVelCatalogueNode
        Dim result As Boolean
        Dim menuitem As MenuItem
        Dim menu As ContextMenu
        Dim parentNode As IQuaneVelProjectNode
        Dim parentCatalogObject As IQuaneVelCatalogueNode
        Dim i As Integer
        Dim j As Integer

        Try
            PWDebug.TraceIn()

            item = ctrlDeviceList.SelectedItem
            If m_Mode = enumCtrlMode.catalogue AndAlso item IsNot Nothing Then
                parentNode = m_SOLRIREL.SelectedProjectNode
                menu = New ContextMenu()

                result = False

                Dim lUI As IQuaneVelControlInformation = TryCast(item, IQuaneVelControlInformation)
                If lUI IsNot Nothing Then
                    Dim lAsyncResult As IAsyncResult

                    ' Errors from EndGetUserInterfaceInfo are swallowed, so a failing item just
                    ' leaves Info disabled.
                    lAsyncResult = lUI.BeginGetUserInterfaceInfo(QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "", Nothing, Nothing)
                    If lAsyncResult IsNot Nothing Then
                        Try
                            result = lUI.EndGetUserInterfaceInfo(lAsyncResult) IsNot Nothing
                        Catch ex As Exception

                        End Try
                    End If
                End If

                menuitem = New MenuItem(m_Language.GetString("mnModuleInfo", "&Info"), AddressOf mnModuleInfo_Click)
                menuitem.Enabled = result
                menuitem.Tag = item
                menu.MenuItems.Add(menuitem)

                ' Add needs planning rights. Without a project node, only items that require no
                ' protocol can be added.
                result = m_UserFlags(3)
                If result Then
                    If parentNode Is Nothing Then
                        If item.RequiredProtocols.Count > 0 Then
                            result = False
                        End If
                    Else
                        parentCatalogObject = parentNode.CatalogueObject
                        result = False
                        If parentCatalogObject IsNot Nothing Then
                            For i = 0 To item.RequiredProtocols.Count - 1
                                For j = 0 To parentCatalogObject.SupportedProtocols.Count - 1
                                    ' With a project node, one matching Id between the item's
                                    ' required protocols and the project node's supported
                                    ' protocols is enough. An item that requires nothing has
                                    ' nothing to match and so stays disabled, as it does when the
                                    ' project node has no catalogue object.
                                    If item.RequiredProtocols(i).Id = parentCatalogObject.SupportedProtocols(j).Id Then
                                        result = True
                                        Exit For
                                    End If
                                Next j
                                If result Then Exit For
                            Next i
                        End If
                    End If
                End If
                menuitem = New MenuItem(m_Language.GetString("mnModuleAdd", "&Hinzufügen"), AddressOf mnModuleAdd_Click)
                menuitem.Enabled = result
                menuitem.Tag = item
                menu.MenuItems.Add(menuitem)

                ' Both items carry the catalogue node in Tag, so their click handlers act on the
                ' item that was selected when the menu opened.
                menu.Show(ctrlDeviceList, e.Location)
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One handler for all four trees. It rebuilds first when visibility changed and then filters
    ''' for the tree that raised the event.
    ''' </summary>
    Private Sub Tree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
        Handles _
        treeTyp.AfterSelect, _
        treeCompany.AfterSelect, _
        treeProtocoll.AfterSelect, _
        treeGroup.AfterSelect

        Try
            PWDebug.TraceIn()

            If m_bDirty Then
                RefreshCatalogue(False)
            End If
            UpdateNode(CType(sender, TreeView))
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the node under the cursor for every mouse button, so a right-click also changes the
    ''' selection and refills the list.
    ''' </summary>
    Private Sub TreeMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles _
        treeTyp.MouseDown, _
        treeCompany.MouseDown, _
        treeProtocoll.MouseDown, _
        treeGroup.MouseDown
        Dim lTree As TreeView
        Dim lNode As TreeNode

        lTree = CType(sender, TreeView)
        lNode = lTree.GetNodeAt(New Point(e.X, e.Y))
        If Not lNode Is Nothing Then
            lTree.SelectedNode = lNode
        End If
    End Sub

    ''' <summary>
    ''' The button and the title bar arrow both switch the tree panel. The new state is saved on
    ''' unload.
    ''' </summary>
    Private Sub ShowTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btShowTreeView.Click, TitleBar1.ButtonClick
        m_TreeViewVisible = Not m_TreeViewVisible
        UpdateTreeView()
    End Sub

    ''' <summary>
    ''' When showing, the kept width is applied once and reset to 0, so later toggles keep whatever
    ''' width the user dragged. When hiding, the current width is kept first and the panel is
    ''' collapsed to 0; the splitter is disabled while hidden.
    ''' </summary>
    Private Sub UpdateTreeView()
        splitVertical.Enabled = m_TreeViewVisible
        If m_TreeViewVisible Then
            If m_TreeViewWidth > 0 Then
                pnlLeft.Width = m_TreeViewWidth
                m_TreeViewWidth = 0
            End If
            pnlTree.Visible = True
        Else
            If m_TreeViewWidth = 0 Then m_TreeViewWidth = pnlLeft.Width
            pnlLeft.Width = 0
            pnlTree.Visible = False
        End If
        TitleBar1.ArrowButton = IIf(m_TreeViewVisible, Crownwood.DotNetMagic.Controls.ArrowButton.Left, Crownwood.DotNetMagic.Controls.ArrowButton.Right)
        btShowTreeView.ImageIndex = IIf(m_TreeViewVisible, 0, 1)
    End Sub

    ''' <summary>
    ''' Opens the properties window of the node stored in the menu item's Tag as a modal window,
    ''' through the UI kernel.
    ''' </summary>
    Private Sub mnModuleInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lNode As IQuaneVelCatalogueNode
        Dim lMenuItem As MenuItem

        Try
            PWDebug.TraceIn()

            lMenuItem = TryCast(sender, MenuItem)
            If lMenuItem IsNot Nothing Then
                lNode = TryCast(lMenuItem.Tag, IQuaneVelCatalogueNode)
                If lNode IsNot Nothing Then
                    AsyncActionHelper.ShowModalWindow(m_Source.PWPOUiKernel, lNode, QuaneVelEnumUserinterfaceType.PW_FRM_PROPERTIES, "", Nothing)
                End If
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses AddNode, so the role check applies here as well as when the menu was built.
    ''' </summary>
    Private Sub mnModuleAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lNode As IQuaneVelCatalogueNode
        Dim lMenuItem As MenuItem

        Try
            PWDebug.TraceIn()

            lMenuItem = TryCast(sender, MenuItem)
            If lMenuItem IsNot Nothing Then
                lNode = TryCast(lMenuItem.Tag, IQuaneVelCatalogueNode)
                If lNode IsNot Nothing Then
                    AddNode(lNode)
                End If
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A change of the hidden-devices option rebuilds the trees, since hidden nodes also change
    ''' which vendor, group and protocol nodes exist.
    ''' </summary>
    Private Sub chkShowHidden_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowHidden.CheckedChanged
        Try
            PWDebug.TraceIn()

            If m_ShowHidden <> chkShowHidden.Checked Then
                m_ShowHidden = chkShowHidden.Checked
                RefreshCatalogue(False)
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This option affects only the list, so the trees stay and only the current selection is
    ''' filtered again.
    ''' </summary>
    Private Sub chkOnlyCompatibleDevices_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnlyCompatibleDevices.CheckedChanged
        Try
            PWDebug.TraceIn()

            If m_OnlyComatible <> chkOnlyCompatibleDevices.Checked Then
                m_OnlyComatible = chkOnlyCompatibleDevices.Checked
                UpdateNode(GetActivatedTree())
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' In the add and scan dialogs, the list's selection becomes the kernel's selected catalogue
    ''' node. In administration, nodes whose Checked differs from Visible get the new visibility,
    ''' and the docked catalogue is rebuilt. Every mode then asks the window to unload.
    ''' </summary>
    Private Sub btOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOk.Click
        Dim lCatList As List(Of clsCatalogueItem)
        Dim lCatItem As clsCatalogueItem

        Select Case m_Mode
            Case enumCtrlMode.scan, enumCtrlMode.addcatalogue
                m_SOLRIREL.BeginSetSelectedCatalogueNode( _
                    clsGuid.GetGuid(), _
                    ctrlDeviceList.SelectedItem, _
                    Nothing, _
                    Nothing _
                    )

            Case enumCtrlMode.catalogueadmin
                ' Cleared before applying, so a second OK without new edits does nothing.
                If m_CatalogChanged Then
                    m_CatalogChanged = False

                    lCatList = Nothing
                    SyncLock m_LockObject
                        lCatList = m_CatList
                    End SyncLock
                    If Not lCatList Is Nothing Then
                        For Each lCatItem In lCatList
                            ' Only nodes that actually change are sent. Checked True makes a node
                            ' visible, False hides it.
                            If lCatItem.Checked <> lCatItem.Node.Visible Then
                                lCatItem.Node.BeginSetVisible(clsGuid.GetGuid(), lCatItem.Checked, Nothing, Nothing)
                            End If
                        Next lCatItem

                        ' refresh visible flag of loaded catalog.
                        If m_LoadedDeviceCatalog IsNot Nothing Then
                            ' The docked catalogue is rebuilt straight away instead of waiting for
                            ' its m_bDirty check. Its snapshot is kept; only the trees and list
                            ' are rebuilt.
                            m_LoadedDeviceCatalog.RefreshCatalogue(False)
                        End If
                    End If
                End If
        End Select

        Wnd.BeginUnload(clsGuid.GetGuid(), Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Clearing the kernel's catalogue selection tells whoever opened the dialog that no device was
    ''' chosen.
    ''' </summary>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        'Deselect current node
        m_SOLRIREL.BeginSetSelectedCatalogueNode(clsGuid.GetGuid(), Nothing, Nothing, Nothing)
        Wnd.BeginUnload(clsGuid.GetGuid(), Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Shared by the four check buttons. The sender decides the value (the Check buttons give True)
    ''' and the scope (the All buttons change every item, the others only the selected one). For
    ''' example, btUncheckAll clears every Checked flag. Items are matched to the selection by node
    ''' Id.
    ''' </summary>
    Private Sub btCheckUncheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCheck.Click, btCheckAll.Click, btUncheck.Click, btUncheckAll.Click
        Dim lCheck As Boolean
        Dim lAll As Boolean
        Dim lCatList As List(Of clsCatalogueItem)
        Dim lCatItem As clsCatalogueItem

        Try
            PWDebug.TraceIn()

            lCatList = m_CatList
            If Not lCatList Is Nothing Then
                ' The list is refilled afterwards so the changed check marks are shown. The edits
                ' are marked pending for OK.
                lCheck = ((sender Is btCheck) Or (sender Is btCheckAll))
                lAll = ((sender Is btCheckAll) Or (sender Is btUncheckAll))
                If lAll Then
                    For Each lCatItem In lCatList
                        lCatItem.Checked = lCheck
                    Next lCatItem
                Else
                    Dim lSelection As IQuaneVelCatalogueNode
                    lSelection = ctrlDeviceList.SelectedItem
                    If lSelection IsNot Nothing Then
                        For Each lCatItem In lCatList
                            If lCatItem.Node.Id = lSelection.Id Then
                                lCatItem.Checked = lCheck
                                Exit For
                            End If
                        Next lCatItem
                    End If
                End If

                ' The list is refilled with the subset chosen by the tree and the filters.
                UpdateNode(GetActivatedTree())
                m_CatalogChanged = True
            End If

            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds first when visibility changed, then shows the new tab's tree.
    ''' </summary>
    Private Sub tabSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabSort.Click
        Dim lTree As TreeView

        Try
            PWDebug.TraceIn()
            If m_bDirty Then
                RefreshCatalogue(False)
            End If
            lTree = GetActivatedTree
            ' A tree shown for the first time, or first after the trees were rebuilt, has no
            ' selection (under Mono a selected child node outlives Nodes.Clear, detached), so the
            ' root is selected to fill the list.
            If IsNothing(lTree.SelectedNode) OrElse lTree.SelectedNode.TreeView Is Nothing Then
                SelectNode("")
            Else
                UpdateNode(lTree)
            End If
            PWDebug.TraceOut()
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region


End Class
