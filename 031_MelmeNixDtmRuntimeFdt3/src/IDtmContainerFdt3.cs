/*
 * Declares the container of a running FDT 3 DTM, extending IDtmContainer with the FDT 3 DTM
 * object, its state and tag, functions and reports, UI containers, communication channels, going
 * online and offline, and hardware scanning. Events hides the base member with new, so code that
 * holds this interface gets the DTMProxyEvents type.
 */
using System;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.Reporting;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Container of a running FDT 3 DTM: the DTM object, its state, functions, user interfaces and communication.
    /// </summary>
    public interface IDtmContainerFdt3 : IDtmContainer
    {
        IDtm3 Dtm { get; }

        /// <summary>The container's events with their raising methods.</summary>
        new DTMProxyEvents Events { get; }

        DTMStateEnum DTMState { get; }

        string DtmTag { get; set; }

        FunctionInfo FunctionInfo { get; }

        ReportInfo AvailableReports { get; }

        ICommChannelProxyList CommChannelProxies { get; }

        bool HasOpenGui { get; }

        bool ShowIdentificationArea { get; set; }

        SupportedTransfer SupportedOnlineTransfer { get; }

        bool SupportsHardwareScan { get; }

        bool IsScanningForHardware { get; }

        bool IsOnline { get; }

        void ExecuteCommandFunction(CommandFunction function, FdtList<FunctionArgument> args);

        void ExecuteDocumentFunction(DocumentFunction function);

        string GetReport(int reportId, Uri storageDirectory);

        // (the container manager names the arguments: isTopLevelGuiCloseRequest = asyncExec, force = ignoreError)
        void CloseAllGuis(bool isTopLevelGuiCloseRequest, bool force);

        ProcessDataInfo GetProcessDataInfo(Guid identifier);

        Guid ExecuteUiFunction(UiFunction function);

        Guid ExecuteUiFunction(UiFunction function, bool asyncExec);

        Guid ExecuteUiFunctionSync(UiFunction function, bool createWithOpenWindow);

        FunctionResult ExecuteModalUiFunction(UiFunction function);

        /// <summary>
        /// Follows the Try pattern: false means no UI container is known for that invoke ID.
        /// </summary>
        bool TryGetUiContainer(InvokeId invokeId, out IDtmUiContainerFdt3 dtmUiContainer);

        void OnUiContainerClosed(IDtmUiContainerFdt3 dtmUiContainer);

        ICommunicationChannel GetCommunicationChannel(string id);

        void GoOnline(ConnectMode connectMode, DeviceTypeCheckMode checkMode, string deviceTag);

        /// <summary>
        /// Overload that goes online through a given channel container instead of taking a device
        /// tag.
        /// </summary>
        void GoOnline(ICommChannelContainer channelContainer, ConnectMode connectMode, DeviceTypeCheckMode checkMode);

        void GoOffline(bool goDevOffline, bool releaseGoOnlineLock);

        void RaiseDtmProgressEvent(int percentComplete, string message, bool isManual);

        /// <summary>
        /// Paired with UnregisterDtmUi, which is passed the same UI container object.
        /// </summary>
        void RegisterDtmUi(IDtmUiContainerFdt3 dtmUiContainer);

        void UnregisterDtmUi(IDtmUiContainerFdt3 dtmUiContainer);

        void ScanHardware(DTMScanResultHandler scanResultHandler);

        bool CancelScanHardware();

        void OnGuiOpenFailed(IDtmUiContainerFdt3 dtmUiContainer);

        AddressInfo GetAddressInfo(Guid protocolId);
    }
}
