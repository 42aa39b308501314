/*
 * Declares the contract for one running FDT 2 DTM, which pairs read-only state queries with
 * operations on that DTM. Only DtmTag and ShowIdentificationArea can be set; every other property
 * is get-only. Functions run as commands with argument lists, as UI functions or as document
 * functions. TryGetUiContainer, OnUiContainerClosed and OnGuiOpenFailed all work with
 * IDtmUiContainerFdt2 objects. Going online takes either a connect mode with a parent node id or a
 * channel container, and a hardware scan reports through a completion callback.
 */
using System;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.Reporting;
using Fdt.Frame;
using MelmeNix.DtmRuntime.Fdt2;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Container of a running FDT 2 DTM: the DTM object, its state, functions, user interfaces and communication.
    /// </summary>
    public interface IDtmContainerFdt2 : IDtmContainer
    {
        IDtm Dtm { get; }

        string DtmTag { get; set; }

        DTMStateEnum DTMState { get; }

        OnlineState OnlineState { get; }

        bool IsOnline { get; }

        FunctionInfo FunctionInfo { get; }

        ReportInfo AvailableReports { get; }

        ICommChannelProxyList CommChannelProxies { get; }

        bool HasOpenGui { get; }

        bool ShowIdentificationArea { get; set; }

        SupportedTransfer SupportedOnlineTransfer { get; }

        bool SupportsHardwareScan { get; }

        bool IsScanningForHardware { get; }

        IFrame FrameCallback { get; }

        void ExecuteCommandFunction(CommandFunction command, FdtList<FunctionArgument> arguments);

        void ExecuteUiCommandFunction(UiFunction uiFunction, FdtList<FunctionArgument> arguments);

        void ExecuteDocumentFunction(DocumentFunction documentFunction);

        string GetReport(int reportId, Uri storageDirectory);

        void CloseAllGuis(bool wait, bool force);

        /// <summary>
        /// Process data info is looked up by a channel Guid, and address info by a bus type Guid.
        /// </summary>
        ProcessDataInfo GetProcessDataInfo(Guid channelId);

        AddressInfo GetAddressInfo(Guid busTypeId);

        /// <summary>
        /// The ExecuteUiFunction overloads and ExecuteUiFunctionSync return a Guid, while
        /// ExecuteModalUiFunction returns a FunctionResult instead.
        /// </summary>
        Guid ExecuteUiFunction(UiFunction uiFunction);

        Guid ExecuteUiFunction(UiFunction uiFunction, bool showSystemGui);

        Guid ExecuteUiFunctionSync(UiFunction uiFunction, bool showSystemGui);

        FunctionResult ExecuteModalUiFunction(UiFunction uiFunction);

        /// <summary>
        /// Follows the .NET Try pattern: the bool result tells whether a UI container was found for
        /// the InvokeId.
        /// </summary>
        bool TryGetUiContainer(InvokeId id, out IDtmUiContainerFdt2 uiContainer);

        void OnUiContainerClosed(IDtmUiContainerFdt2 uiContainer);

        void OnGuiOpenFailed(IDtmUiContainerFdt2 uiContainer);

        void CloseUiOnFrameRefuseOpenWindow(Guid invokeId);

        Fdt.Communication.ICommunicationChannel GetCommunicationChannel(string channelId);

        void GoOnline(ConnectMode connectMode, string parentNodeId);

        void GoOnline(ICommChannelContainer channelContainer, ConnectMode connectMode);

        void GoOffline(bool keepChannel, bool goOfflineAll);

        void RaiseDtmProgressEvent(int percentageComplete, string message, bool isCancelable);

        void ScanHardware(DTMScanResultHandler completedCallback);

        bool CancelScanHardware();
    }
}
