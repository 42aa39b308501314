using System.ComponentModel;
using System.Linq;

namespace TorneRo
{
    public enum enumItemText
    {
        /// <summary>
        /// not defined
        /// </summary>
        NotDefined,
        /// <summary>
        /// load ad start
        /// </summary>
        [Description("load ad start")]
        AddinLoadAtStart,
        /// <summary>
        /// not load ad start
        /// </summary>
        [Description("not load ad start")]
        AddinNotLoadAtStart,
        /// <summary>
        /// loaded
        /// </summary>
        [Description("loaded")]
        AddinLoadStateLoaded,
        /// <summary>
        /// loaded / protected
        /// </summary>
        [Description("loaded / protected")]
        AddinLoadStateLoadedProtected,
        /// <summary>
        /// not loaded
        /// </summary>
        [Description("not loaded")]
        AddinLoadStateNotLoaded,
        /// <summary>
        /// not loaded / protected
        /// </summary>
        [Description("not loaded / protected")]
        AddinLoadStateNotLoadedProtected,
        /// <summary>
        /// <Empty>
        /// </summary>
        [Description("<Empty>")]
        EmptySearchItem,
        /// <summary>
        /// Add device
        /// </summary>
        [Description("Add device")]
        DeviceMenuAdd,
        /// <summary>
        /// Remove device
        /// </summary>
        [Description("Remove device")]
        DeviceMenuDelete,
        /// <summary>
        /// Remove all devices
        /// </summary>
        [Description("Remove all devices")]
        DeviceMenuDeleteAll,
        /// <summary>
        /// Select multiple devices
        /// </summary>
        [Description("Select multiple devices")]
        DeviceMenuSelectMultiple,
        /// <summary>
        /// Exchange device
        /// </summary>
        [Description("Exchange device")]
        DeviceMenuExchange,
        /// <summary>
        /// Rename
        /// </summary>
        [Description("Rename")]
        DeviceMenuRename,
        /// <summary>
        /// Connect
        /// </summary>
        [Description("Connect")]
        DeviceMenuConnect,
        /// <summary>
        /// Disconnect
        /// </summary>
        [Description("Disconnect")]
        DeviceMenuDisconnect,
        /// <summary>
        /// Load from devices
        /// </summary>
        [Description("Load from devices")]
        DeviceMenuReadAllDevice,
        /// <summary>
        /// Store to devices
        /// </summary>
        [Description("Store to devices")]
        DeviceMenuWriteAllDevice,
        /// <summary>
        /// Load from device
        /// </summary>
        [Description("Load from device")]
        DeviceMenuReadDevice,
        /// <summary>
        /// Store to device
        /// </summary>
        [Description("Store to device")]
        DeviceMenuWriteDevice,
        /// <summary>
        /// Print
        /// </summary>
        [Description("Print")]
        DeviceMenuPrint,
        /// <summary>
        /// Print project
        /// </summary>
        [Description("Print project")]
        DeviceMenuPrintProject,
        /// <summary>
        /// Additional functions
        /// </summary>
        [Description("Additional functions")]
        DeviceMenuAdditionalFunc,
        /// <summary>
        /// Properties
        /// </summary>
        [Description("Properties")]
        DeviceMenuProperties,
        /// <summary>
        /// Refresh project view sort (%s1).
        /// </summary>
        [Description("Refresh project view sort (%s1)")]
        DeviceMenuSortProjectView,
        /// <summary>
        /// Copy
        /// </summary>
        [Description("Copy")]
        DeviceMenuCopyNode,
        /// <summary>
        /// Paste
        /// </summary>
        [Description("Paste")]
        DeviceMenuPasteNode,
        /// <summary>
        /// No devices selected
        /// </summary>
        [Description("No devices selected")]
        MultiSelectNoDevicesSelected,
        /// <summary>
        /// %s1 of %s2 device(s) selected.
        /// </summary>
        [Description("%s1 of %s2 device(s) selected")]
        MultiSelectNumberOfSelectedDevices,
        /// <summary>
        /// Remove device(s)
        /// </summary>
        [Description("Remove device(s)")]
        MultiSelectRemoveDevices,
        /// <summary>
        /// Connect device(s)
        /// </summary>
        [Description("Connect device(s)")]
        MultiSelectConnectDevices,
        /// <summary>
        /// Disconnect device(s)
        /// </summary>
        [Description("Disconnect device(s)")]
        MultiSelectDisconnectDevices,
        /// <summary>
        /// Load from device(s)
        /// </summary>
        [Description("Load from device(s)")]
        MultiSelectUploadDevices,
        /// <summary>
        /// Store to device(s)
        /// </summary>
        [Description("Store to device(s)")]
        MultiSelectDownloadDevices,
        /// <summary>
        /// Select all
        /// </summary>
        [Description("Select all")]
        MultiSelectSelectAll,
        /// <summary>
        /// Unselect all
        /// </summary>
        [Description("Unselect all")]
        MultiSelectUnselectAll,
        /// <summary>
        /// Currently diagnosis is active, connect is only possible, if diagnosis is stopped. Stop diagnosis now?
        /// </summary>
        [Description("Currently diagnosis is active, connect is only possible, if diagnosis is stopped. Stop diagnosis now?")]
        MsgConnectStopDiagnosis,
        /// <summary>
        /// Refresh device catalogue?
        /// </summary>
        [Description("Refresh device catalogue?")]
        MsgRefreshDeviceCatalogue,
        /// <summary>
        /// Install package %s1?
        /// </summary>
        [Description("Install package %s1?")]
        MsgInstallPackage,
        /// <summary>
        /// Update package %s1?
        /// </summary>
        [Description("Update package %s1?")]
        MsgUpdatePackage,
        /// <summary>
        /// The changes of the update service only become active after the next QuaneVel restart.
        /// </summary>
        [Description("The changes of the update service only become active after the next QuaneVel restart.")]
        MsgUpdateServiceChangeAcriveAfterProgramRestart
    }
}
