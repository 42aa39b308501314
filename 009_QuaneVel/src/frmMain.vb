' Holds the state of the main MDI window, with no executable logic: Win32 imports that change a
' window's style bits and the thread execution state, the menu, status and toolstrip controls, and
' fields that track files, tree selection, connection, add-in windows and diagnosis scan progress.
' It also declares localized menu captions, fixed GUID keys for project and plant menu entries,
' and image indices for toolbar and status icons. Other partial parts of frmMain assign these
' fields and read them. Option Strict Off covers only this file, because Option statements are per
' source file.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.IO
Imports System.ComponentModel
Imports JALREFENMsgBox = JALREFEN.MsgBox.MsgBox
Imports QuaneVel.Utils
Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations
Imports System.Collections.Generic
Imports QuaneVel.Classes
Imports QuaneVel.Forms
Imports QuaneVel.Roles
Imports JALREFEN
Imports JALREFEN.MsgBox
Imports JALREFEN.Utils
Imports PWUtil5

Namespace QuaneVel
Partial Class frmMain

    Inherits frmBaseForm

    Implements IPWLanguage, IQuaneVelDescriptor, IQuaneVelWindow

    ''' <summary>
    ''' GWL_STYLE is the index that GetWindowLong and SetWindowLong read and write as the window's
    ''' style word.
    ''' </summary>
    Private Const GWL_STYLE As Integer = -16
    ''' <summary>
    ''' Style bits for the horizontal and vertical scrollbars. Reading the style with GWL_STYLE,
    ''' ORing in both bits and writing the result back adds both bars. For example, a style of 0
    ''' becomes &amp;H300000.
    ''' </summary>
    Private Const WS_HSCROLL As Integer = &H100000
    Private Const WS_VSCROLL As Integer = &H200000

    ' General Functions: These two functions allow you to enable scrollbars on MDI parent form (frmMain)
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' Both imports use the ANSI entry points and take the window handle as a 32-bit Integer.
    ''' GetWindowLong returns the current style; SetWindowLong returns the previous value.
    ''' </summary>
    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    '*** Prevent Port Owner to sleep / Worker Thread running

    ' Prevent Windows sleep
    Private Const ES_AWAYMODE_REQUIRED As UInt32 = &H40
    ''' <summary>
    ''' With ES_CONTINUOUS, the requested flags stay in force until the next call that includes
    ''' ES_CONTINUOUS. Without it, a call only resets the idle timer once.
    ''' </summary>
    Private Const ES_CONTINUOUS As UInt32 = &H80000000UI
    ''' <summary>
    ''' ES_DISPLAY_REQUIRED keeps the display on and ES_SYSTEM_REQUIRED keeps the system awake.
    ''' ES_CONTINUOUS Or ES_SYSTEM_REQUIRED gives &amp;H80000001.
    ''' </summary>
    Private Const ES_DISPLAY_REQUIRED As UInt32 = &H2
    Private Const ES_SYSTEM_REQUIRED As UInt32 = &H1

    ''' <summary>
    ''' Returns the previous execution state, or zero if the call fails. Calling it with
    ''' ES_CONTINUOUS alone clears the earlier requests.
    ''' </summary>
    Public Declare Function SetThreadExecutionState Lib "kernel32.dll" (ByVal state As UInt32) As UInt32

    ''' <summary>
    ''' Fixed sizing values shared by the other parts of the class. Changing one changes every
    ''' layout calculation that reads it.
    ''' </summary>
    Private Const CSHRINKMAXWIDTH As Integer = 80
    Private Const CTABCONTROLWIDTHOFFSET As Integer = 50
    Private Const CTABHEADERWIDTHOFFSET As Integer = 40
    Private Const CAVERAGESYMBWIDTH As Integer = 8
    Private Const CCAPTIONPART1MINLENGTH As Integer = 3

#Region "Properties"
    '---------------------------------------------------------------------------------------
    ' Properties
    '---------------------------------------------------------------------------------------
#Region " Variables and Controls "

    ' CONTROLS
    Friend WithEvents stripStatus As System.Windows.Forms.StatusStrip

    ''' <summary>
    ''' Declared WithEvents so the other partial parts can attach handlers to these controls with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents stripMenu As System.Windows.Forms.MenuStrip

    ''' <summary>
    ''' One panel for each form edge, so a toolstrip can dock on any of the four sides. The same
    ''' panels can also be gathered in m_ToolstripPanelList.
    ''' </summary>
    Friend WithEvents ToolStripPanelTop As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStripPanelBottom As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStripPanelLeft As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ToolStripPanelRight As System.Windows.Forms.ToolStripPanel

    ' BASE VARIABLES
    Friend WithEvents stiConnectState As ToolStripStatusLabel
    ''' <summary>
    ''' Status strip labels for the changed flag, error state, current file, user role and an area
    ''' kept for progress display.
    ''' </summary>
    Friend WithEvents stiChangedState As ToolStripStatusLabel
    Friend WithEvents stiError As ToolStripStatusLabel
    Friend WithEvents stiFile As ToolStripStatusLabel
    Friend WithEvents stiUserRole As ToolStripStatusLabel
    Friend WithEvents stiProgressArea As ToolStripStatusLabel

    ''' <summary>
    ''' Tabbed document area from the DotNetMagic library. Its visual style relates to
    ''' m_DockingStyle.
    ''' </summary>
    Friend WithEvents tabgrpMain As Crownwood.DotNetMagic.Controls.TabbedGroups
    ''' <summary>
    ''' Progress bar declared WithEvents next to the status labels.
    ''' </summary>
    Friend WithEvents prgProgress As ProgressBar

    ' Our only MdiCLient ...

    ' PWUA File-Logging Layer 
    Private m_FileLog As clsFileLogging

    ' sets the addin-Id which has currently opened the Err-inst-window
    Private m_ErrorMonitorAddinId As String
    ' sets the addin-userinterfaceType
    Private m_ErrorMonitorAddinUiTyp As QuaneVelEnumUserinterfaceType
    ' addin-UserinterfaceType Info
    Private m_ErrorMonitorAddinUiTypInfo As String

    ' Windows-Menu-List-Collection
    Private m_WindowMenuListCol As clsCollection

    ' Profile-List-Collection
    Private m_ProfileListCol As clsCollection

    ' Projekt Window
    Private m_WndProject As String
    ' Device Catalogue Window
    Private m_WndDeviceCatalogue As String

    ' Theme from DotNetMagic
    Protected m_DockingStyle As Crownwood.DotNetMagic.Common.VisualStyle

    '---------------------------------------------------------------------------------------
#End Region
#Region " Application Variables "

    ' Last File Name
    Private m_LastKnownFilename As String

    ' For now we are handling a SINGLE document approach - store the collection of UID of the
    ' device menu used here - obviously in a multiple document approach we would put this
    ' information per document.
    Private m_SelectedNodeId As String

    ' Recent file list
    '---------------------------------------------------------------------------------------

#End Region
#Region " Delegates "

    ''' <summary>
    ''' Delegate fields for the create, remove and update operations on progress indicators. They
    ''' are assigned in another part of the class.
    ''' </summary>
    Private m_CreateProgressDelegate As CreateProgressDelegate

    Private m_RemoveProgressDelegate As RemoveProgressDelegate

    Private m_UpdateProgressDelegate As UpdateProgressDelegate

    ''' <summary>
    ''' Delegates for adding, activating and removing MDI children, tab pages and docking content.
    ''' There is one field per operation and kind.
    ''' </summary>
    Private m_AddMDIChildDelegate As AddMDIChildDelegate

    Private m_ActivateMDIChildDelegate As ActivateMDIChildDelegate

    Private m_RemoveMDIChildDelegate As RemoveMDIChildDelegate

    Private m_AddTabPageDelegate As AddTabPageDelegate

    Private m_ActivateTabPageDelegate As ActivateTabPageDelegate

    Private m_RemoveTabPageDelegate As RemoveTabPageDelegate

    Private m_AddContentDelegate As AddContentDelegate

    Private m_ActivateContentDelegate As ActivateContentDelegate

    Private m_RemoveContentDelegate As RemoveContentDelegate

#End Region
#Region " Global Private Variables "

    'LANGUAGE CONTROL
    Private m_Language As clsControlLanguageHelper
    ''' <summary>
    ''' Localized caption text kept as strings so it can be replaced when the UI language changes.
    ''' </summary>
    Private m_ErrorMonitorStr As String
    Private m_ErrorStr As String
    Private m_NonameFileStr As String

    ' Array containing the user roles flags

    ' the root node for the device menu tree opened.
    Private m_DeviceMenuNode As IQuaneVelProjectNode

    ' Current selected Node in Devicetree
    Private m_CurDeviceMenuNode As IQuaneVelProjectNode
    ''' <summary>
    ''' Tracks the current plant-side node next to the current project node. The two use different
    ''' interfaces, so each selection has its own field.
    ''' </summary>
    Private m_CurPlantMenuNode As IQuaneVelPlantNode

    ' True while processing Click-Event from DeviceMenu

    ' For close handling
    Private m_CloseHandled As Boolean

    ' New Thread (TermCtlThread) 
    Private m_Thread As Thread

    ' Flag to check active connection to sensor
    Private m_Connected As Boolean

    ' We only allow one of the add-ins to be active at any one time - so hold a member
    ' for the active instance
    Private m_InstanceCommunicationWindow As frmInstanceCommunicationWindow

    ''' <summary>
    ''' The control and the form that show diagnosis scan progress. They live as long as a scan is
    ''' shown.
    ''' </summary>
    Private m_DiagnosisScanProgressCtrl As ctrlProgress
    Private m_DiagnosisScanProgressFrm As frmProgress

    ''' <summary>
    ''' Count of nodes already scanned, kept next to the list of project nodes queued for the scan.
    ''' For example, 3 scanned out of a 12-node list.
    ''' </summary>
    Private m_AlreadyScannedDevicesCount As Integer
    Private m_DiagnosisProjectNodesToScan As List(Of IQuaneVelProjectNode)

    ''' <summary>
    ''' Collection of the progress entries currently shown.
    ''' </summary>
    Private m_ProgressCol As clsCollection

    ' Class to hold command-line argument data
    Private m_CmdLine As clsCmdLine

    ''' <summary>
    ''' Flag for the exclusive add-in mode, set outside this file.
    ''' </summary>
    Private m_ExclusiveAddinMode As Boolean

    ' Managed code replacement for older screen location control
    Private m_RestoreScreenPosition As String

    ''' <summary>
    ''' Class string for the options UI. It is kept as text rather than a typed reference.
    ''' </summary>
    Private m_PWUAOptionsUiClassString As String

    ''' <summary>
    ''' Flag for seamless mode, set outside this file.
    ''' </summary>
    Private m_SeamlessMode As Boolean

    ' The mutex object shared between the different instances
    Private m_SingleInstanceMutexId As String

    ''' <summary>
    ''' Starts as True when the form is constructed, so it reads True until some other code clears
    ''' it.
    ''' </summary>
    Private m_PreformInitializedFinished As Boolean = True


#End Region

#Region " Menu Handler "

    ''' <summary>
    ''' Collection of menu entries, with the unique name of the main menu kept alongside it.
    ''' </summary>
    Private m_MenuCol As clsCollection

    Private m_MainMenuUniqueName As String

#Region "Menu - File"
    ' MainMenu File 

    Private mnFile As ToolStripMenuItem
    ''' <summary>
    ''' These items are declared without WithEvents, so their Click handlers must be attached with
    ''' AddHandler rather than Handles clauses.
    ''' </summary>
    Private mnNew As ToolStripMenuItem
    Private mnOpen As ToolStripMenuItem
    Private mnClose As ToolStripMenuItem
    Private mnSave As ToolStripMenuItem
    Private mnSaveAs As ToolStripMenuItem
    Private mnOpenTemplate As ToolStripMenuItem
    Private mnSaveTemplate As ToolStripMenuItem
    ''' <summary>
    ''' An upper bound of 5 gives six slots, indexes 0 through 5. Code that loops over the recent
    ''' files must stop at mnRecentFiles.Length - 1.
    ''' </summary>
    Private mnRecentFiles(5) As ToolStripMenuItem
    ''' <summary>
    ''' Separator placed next to the recent file entries in the File menu.
    ''' </summary>
    Private mnRecentFilesSep As ToolStripSeparator
    Private mnExit As ToolStripMenuItem

#End Region
#Region "Menu - Edit"
    ''' <summary>
    ''' Edit menu with undo, redo and clipboard commands.
    ''' </summary>
    Private mnEdit As ToolStripMenuItem
    Private mnUndo As ToolStripMenuItem
    Private mnRedo As ToolStripMenuItem
    Private mnCut As ToolStripMenuItem
    Private mnCopy As ToolStripMenuItem
    Private mnPaste As ToolStripMenuItem
#End Region

#Region "Menu - View"
    ''' <summary>
    ''' View menu items for toolbars, the status bar, the project window and the catalogue window.
    ''' </summary>
    Private mnView As ToolStripMenuItem
    Private mnToolbars As ToolStripMenuItem
    Private mnStatusBar As ToolStripMenuItem
    Private mnProjectWindow As ToolStripMenuItem
    Private mnCatalogue As ToolStripMenuItem
#End Region

#Region "Menu - Project"
    ''' <summary>
    ''' Project menu root. It holds the upload, download, print, profile and device entries.
    ''' </summary>
    Private mnProject As ToolStripMenuItem                 ' Project Menu

    ' Project Menu upload / download
    Private mnUpload As ToolStripMenuItem                      '  Upload
    Private mnDownload As ToolStripMenuItem                    '  Download
    ''' <summary>
    ''' Entry that requests device states for the whole project rather than for one node.
    ''' </summary>
    Private mnGetDeviceStatesCompleteProject As ToolStripMenuItem
    Private mnPrint As ToolStripMenuItem                        '  Print
    ''' <summary>
    ''' Profile submenu with entries to add or modify and to rename or delete profiles.
    ''' </summary>
    Private mnProfile As ToolStripMenuItem
    Private mnProfileAddModify As ToolStripMenuItem
    Private mnProfileRenameDelete As ToolStripMenuItem
    Private mnDevice As ToolStripMenuItem

#End Region

#Region "Menu - Extras"
    ''' <summary>
    ''' Extras menu with user management, device catalogue administration, options and add-ins.
    ''' </summary>
    Private mnExtras As ToolStripMenuItem

    Private mnUserManagement As ToolStripMenuItem
    Private mnDeviceCatalogueAdministration As ToolStripMenuItem
    Private mnOptions As ToolStripMenuItem
    Private mnAddins As ToolStripMenuItem
#End Region

#Region "Menu - Window"
    ' Window (mdi multiswitcher) menu
    Private mnWindow As ToolStripMenuItem                   ' MDI Window Menu
    ''' <summary>
    ''' Window menu entries for MDI arrangement and navigation.
    ''' </summary>
    Private mnClassicMDI As ToolStripMenuItem

    Private mnArrange As ToolStripMenuItem
    Private mnRebalance As ToolStripMenuItem
    Private mnNextWindow As ToolStripMenuItem
    Private mnCloseAll As ToolStripMenuItem
    ''' <summary>
    ''' These separators enclose the additional-windows entry and the list of open windows that
    ''' follows it.
    ''' </summary>
    Private mnAdditionalWindowsSep As ToolStripSeparator
    Private mnAdditionalWindows As ToolStripMenuItem
    Private mnWindowListSep As ToolStripSeparator

#End Region

#Region "Menu - Help"
    ''' <summary>
    ''' Help menu with contents and about entries.
    ''' </summary>
    Private mnHelp As ToolStripMenuItem
    Private mnContents As ToolStripMenuItem
    Private mnAbout As ToolStripMenuItem

#End Region

    ' LANGUAGE CONTROL

#Region "Menu - String variables"
    ' ProjectTree names
    Private m_MenuConnectStr As String
    ''' <summary>
    ''' Localized captions for the project tree context menu. Each caption matches one of the
    ''' project ID constants below.
    ''' </summary>
    Private m_MenuDisconnectStr As String
    Private m_MenuReadDeviceStr As String
    Private m_MenuWriteDeviceStr As String
    Private m_MenuAdditionalFuncStr As String
    Private m_MenuPrintStr As String
    Private m_MenuAddStr As String
    Private m_MenuExchangeStr As String
    Private m_MenuDeleteStr As String
    Private m_MenuPropertiesStr As String
    Private m_MenuWritefileStr As String
    Private m_MenuGetDeviceStateStr As String

    ' Menu entries for ProjectPlantMenu
    Private m_MenuPlantReadDeviceStr As String
    ''' <summary>
    ''' Localized captions for the plant tree context menu, including the entries that add or delete
    ''' an icon.
    ''' </summary>
    Private m_MenuPlantWriteDeviceStr As String
    Private m_MenuPlantConnectStr As String
    Private m_MenuPlantDisconnectStr As String
    Private m_MenuDeviceStr As String
    Private m_MenuPlantAddStr As String
    Private m_MenuPlantDeleteStr As String
    Private m_MenuPlantAddIconStr As String
    Private m_MenuPlantDeleteIconStr As String
    Private m_MenuPlantReadDeviceStatesStr As String

    ''' <summary>
    ''' Localized text shown while a diagnosis scan is active.
    ''' </summary>
    Private m_DiagnosisScanActiveStr As String

#End Region

#Region " Menu key values "

    ' Definition of Menu Unique Names
    Private Const ID_PLANTCONNECT As String = "{FC013857-58C3-4300-9AC7-828412B34CF2}"
    ''' <summary>
    ''' Each plant entry has its own GUID string as a fixed key. The keys must stay distinct, so no
    ''' two menu entries can share a unique name.
    ''' </summary>
    Private Const ID_PLANTDISCONNECT As String = "{297BA7C6-A070-496c-8672-B29E6B18AC6F}"
    Private Const ID_PLANTREADDEVICE As String = "{553A4792-6544-4b16-A8C9-1B2840CC5704}"
    Private Const ID_PLANTWRITEDEVICE As String = "{DAAABA6D-EFEC-4d0e-B88D-AB12AC2F5931}"
    Private Const ID_PLANTDEVICE As String = "{50412728-5A85-41b1-A357-743C4B134C19}"
    Private Const ID_PLANTADD As String = "{7AE182F2-CF47-4d87-98D9-35B72DC50D9D}"
    Private Const ID_PLANTDELETE As String = "{A42FC1E9-38BA-4692-AD36-EAA963A79040}"
    Private Const ID_PLANTICONADD As String = "{CA342CF9-93F8-4f0c-8744-CB8567214E36}"
    Private Const ID_PLANTICONDELETE As String = "{AF76BB33-7E5C-4255-B416-D90D8A6EE2E4}"

    ''' <summary>
    ''' Keys for the project tree context menu entries. They are separate from the plant keys above.
    ''' </summary>
    Private Const ID_CONNECT As String = "{4910D7A7-CC18-4c2f-8AB8-8A530C743512}"
    Private Const ID_DISCONNECT As String = "{6784BBD4-D659-4cd1-9419-076519E30EDD}"
    Private Const ID_READDEVICE As String = "{8F51C85A-ADB0-4701-A364-91CDE34F06CF}"
    Private Const ID_WRITEDEVICE As String = "{AB1A3AA0-B42D-477a-A259-61E6863FB3F9}"
    Private Const ID_EDITDEVICE As String = "{93596940-FBD1-46bf-9908-B64191546506}"
    Private Const ID_ADDITIONALFUNCS As String = "{DBAC33D3-C422-4820-9B2C-B351B4EA24DB}"
    Private Const ID_PRINT As String = "{AFDEA53D-B303-4c49-8FCC-81E8DA882E87}"
    Private Const ID_ADD As String = "{F904896E-3E2A-4a2c-91D0-FCE76DDC6A01}"

    ''' <summary>
    ''' Keys for the exchange, delete, properties and device-state entries. ID_READ_DEVICE_STATES is
    ''' distinct from the single-device ID_GET_DEVICE_STATE.
    ''' </summary>
    Private Const ID_EXCHANGE As String = "{178EB23F-D753-46AE-A9ED-66AC57FF6328}"
    Private Const ID_DELETE As String = "{1B0850E3-CA59-42a4-B0F5-6C1208AADF1C}"
    Private Const ID_PROPERTIES As String = "{810FFC97-B971-4908-9493-64011B430C5F}"
    Private Const ID_GET_DEVICE_STATE As String = "{17586BB7-2793-444e-B3BD-C76DBC17B585}"
    Private Const ID_READ_DEVICE_STATES As String = "{5EF67407-89D1-47ad-8B78-5A2C6F6E95AF}"

    ''' <summary>
    ''' Key for the diagnosis scan progress entry, kept apart from all menu keys.
    ''' </summary>
    Private Const ID_DIAGNOSISSCAN_PROGRESS As String = "{6E892253-FF25-4EDA-AC93-54706CA337AD}"

#End Region

#Region " Toolbar common Variables "

    ''' <summary>
    ''' Positions in the toolbar image list, 0 through 16. The list must hold its images in exactly
    ''' this order, or buttons show the wrong icon.
    ''' </summary>
    Private Const C_IMAGEINDEX_NEW As Integer = 0
    Private Const C_IMAGEINDEX_OPEN As Integer = 1
    Private Const C_IMAGEINDEX_SAVE As Integer = 2
    Private Const C_IMAGEINDEX_PRINT As Integer = 3
    Private Const C_IMAGEINDEX_PARAMETER As Integer = 4
    Private Const C_IMAGEINDEX_READDEVICE As Integer = 5
    Private Const C_IMAGEINDEX_WRITEDEVICE As Integer = 6
    Private Const C_IMAGEINDEX_SAVEFILE As Integer = 7
    Private Const C_IMAGEINDEX_PROJECT As Integer = 8
    Private Const C_IMAGEINDEX_DEVICECAT As Integer = 9
    Private Const C_IMAGEINDEX_ADDDEVICE As Integer = 10
    Private Const C_IMAGEINDEX_DELETEDEVICE As Integer = 11
    Private Const C_IMAGEINDEX_CONNECT As Integer = 12
    Private Const C_IMAGEINDEX_DISCONNECT As Integer = 13
    Private Const C_IMAGEINDEX_DIAGNOSISSCAN As Integer = 14
    Private Const C_IMAGEINDEX_CANCELDIAGNOSISSCAN As Integer = 15
    Private Const C_IMAGEINDEX_PROFILE As Integer = 16

    ' Tabs
    Private m_ToolbarItemList As New Generic.Dictionary(Of String, TOOLBAR_DESC)
    ''' <summary>
    ''' Toolstrip descriptions keyed by string, next to the toolbar item descriptions above.
    ''' </summary>
    Private m_ToolBarList As New Dictionary(Of String, clsToolstripDescription)
    ''' <summary>
    ''' Records whether toolbar setup has already run.
    ''' </summary>
    Private m_ToolbarInitialized As Boolean
    ' Set when OnLoad applied the saved toolbar layout; timStartup applies it once more.
    Private m_ToolStripsLayoutLoaded As Boolean

    ''' <summary>
    ''' Holds the ToolStripPanels collected for layout handling.
    ''' </summary>
    Private m_ToolstripPanelList As New List(Of ToolStripPanel)


    ' Toolbar Button File New
    Private ToolbarItemNew As ToolStripButton

    ' Toolbar Button File Open
    Private ToolbarItemOpen As ToolStripButton

    ' Toolbar Button File Save
    Private ToolbarItemSave As ToolStripButton

    ' Toolbar Button Print 
    Private ToolbarItemPrint As ToolStripButton

    ' Toolbar Button Profiles
    Private ToolbarItemProfiles As ToolStripDropDownButton

    ' Toolbar Button Parameter 
    Private ToolbarItemParameter As ToolStripButton

    ' Toolbar Button Readdevice
    Private ToolbarItemReaddevice As ToolStripButton

    ' Toolbar Button Wrtitedevice 
    Private ToolbarItemWritedevice As ToolStripButton

    ' Toolbar Button Project
    Private ToolbarItemProject As ToolStripButton

    ' Toolbar Button DeviceCatalogue
    Private ToolbarItemDeviceCatalogue As ToolStripButton

    ' Toolbar Button ProjectAdd
    Private ProjToolbarItemAdd As ToolStripButton

    ' Toolbar Button ProjectDelete
    Private ProjToolbarItemDelete As ToolStripButton

    ' Toolbar Button ProjectConnect
    Private ProjToolbarItemConnect As ToolStripButton

    ' Toolbar Button ProjectDisonnect
    Private ProjToolbarItemDisconnect As ToolStripButton


    ' diagnosis scan 
    Private ProjToolbarItemDiagnosisScan As ToolStripButton


#End Region

#Region " Private Constants "

    ' Status Toolbar Icons
    Private Const CSTATUSICON_EMPTY As Integer = 0
    ''' <summary>
    ''' Status icon indices from 0 (empty) through 3 (changed). The error state uses separate
    ''' inactive and active icons.
    ''' </summary>
    Private Const CSTATUSICON_ERROR_INACTIVE As Integer = 1
    Private Const CSTATUSICON_ERROR_ACTIVE As Integer = 2
    Private Const CSTATUSICON_CHANGED As Integer = 3

    ' Information for registry handling
    Private Const CREG_FILE As String = "File"

#End Region


    ' max number of active MDI child-windows (for the Window - Menu)
    Private Const CMENU_WINDOW_MAX_COUNT As Integer = 10
#End Region
#End Region
#Region " Add-in property variables "
    ''' <summary>
    ''' Startup timer, declared WithEvents so a Tick handler can be attached with Handles.
    ''' </summary>
    Friend WithEvents timStartup As System.Windows.Forms.Timer

    ''' <summary>
    ''' Picture box used as a background element of the form.
    ''' </summary>
    Friend WithEvents picBackground As System.Windows.Forms.PictureBox
    ' max number of active MDI child-windows (for the Profile - Menu)
    Private Const CMENU_PROFILE_MAX_COUNT As Integer = 10
    ''' <summary>
    ''' Container for components created with the form.
    ''' </summary>
    Private components As IContainer
    ''' <summary>
    ''' Image lists for status icons, connection state icons and the 16-pixel icon set. The index
    ''' constants above depend on the order of their images.
    ''' </summary>
    Friend WithEvents imgStatusbar As System.Windows.Forms.ImageList
    Friend WithEvents imgConnectState As System.Windows.Forms.ImageList
    Friend WithEvents imgIcons16 As System.Windows.Forms.ImageList

#End Region

End Class
End Namespace
