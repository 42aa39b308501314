using System;
using System.Collections.Generic;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using ApplicationId = Fdt.Dtm.Functions.ApplicationId;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>
    /// The proxy of a test DTM: it tells the DTM's identity, type and channels; the DTM does not run, so its
    /// functions, user interface and online operations are not there.
    /// </summary>
    internal sealed class TestDtmProxy : IDTMProxy
    {
        private readonly DtmContainerHolder holder;

        public TestDtmProxy(DtmContainerHolder holder)
        {
            this.holder = holder;
        }

        private TestContainer Container => (TestContainer)holder.DtmContainer;

        public FDTVersion FdtVersion => Container.DtmDeviceTypeInfo.SupportedFDTVersion;

        public bool HasCommChannels => Container.CommChannelInfos.Count > 0;

        public IReadOnlyCollection<CommChannelInfo> CommChannelInfos => Container.CommChannelInfos;

        public ICommChannelProxyList CommChannels => throw NotThere();

        public bool HasBlocks => false;

        public IDTMProxyList Blocks => throw NotThere();

        public IDtmProxyEvents Events => Container.Events;

        public DTMStateEnum DTMState => DTMStateEnum.up;

        public string DTMID => Container.DtmId;

        public string TAG
        {
            get { return Container.DtmData.XmlParameterTag; }
            set { Container.DtmData.XmlParameterTag = value; }
        }

        public bool IsBusy => Container.IsBusy;

        public bool IsGUIOpened => false;

        public ITypeInfoProvider DTMDeviceTypeInfo => Container.DtmDeviceTypeInfo;

        public int DTMProcessID => 0;

        public FunctionInfo DTMFunctions => null;

        public string DefaultFunctionId => null;

        public ReportInfo AvailableReports => null;

        public bool HideIdentificationAreaOnUiFunctions { get; set; }

        public bool IsOnline => false;

        public bool IsScanningForHardware => false;

        public SupportedTransfer SupportedOnlineTransfer => default(SupportedTransfer);

        public bool SupportsHardwareScan => false;

        public void Save()
        {
            Container.DtmData.Flush();
        }

        public void SetChildBusAddresses(string[] childIDs)
        {
        }

        public ICustomBusAddress GetCustomBusAddress(Guid protocolId)
        {
            return null;
        }

        public ICommChannelProxy GetCommChannelByChannelId(string channelId)
        {
            throw NotThere();
        }

        public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
        {
            return Container.ActiveProtocols;
        }

        public bool ExecuteDefaultFunction() => false;

        public bool OpenGUI(bool modal) => false;

        public bool OpenGUI(ApplicationId applicationId) => false;

        public bool OpenGUI(ApplicationId applicationId, bool modal) => false;

        public void CloseAllGUIs()
        {
        }

        public Guid ExecuteFunction(FunctionItem functionItem) => throw NotThere();

        public void ExecuteCommandFunction(ExecutableFunction commandFunction, FdtList<FunctionArgument> functionArguments) => throw NotThere();

        public string GetReport(int reportId, Uri directoryPath) => throw NotThere();

        public void GoOnline(ConnectMode connectMode) => throw NotThere();

        public void GoOnline(ConnectMode connectMode, string parentNodeId) => throw NotThere();

        public void GoOffline(bool forced)
        {
        }

        public void UploadParameters() => throw NotThere();

        public void DownloadParameters() => throw NotThere();

        public bool CancelOperation() => true;

        public void ScanHardware(DTMScanResultHandler callback) => throw NotThere();

        public bool CancelScanHardware() => true;

        public void Dispose()
        {
            holder.Dispose();
        }

        private static NotSupportedException NotThere()
        {
            return new NotSupportedException("Test DTMs do not run.");
        }
    }
}
