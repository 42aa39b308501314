// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace SimDtmFdt3
{
    /// <summary>
    /// The stand-in DTM's info builder: the frame asks it for the DTM's catalog information (DTM info, device types,
    /// device identifications) when it registers the DTM.
    /// </summary>
    public sealed class SimDtmInfoBuilder : IDtmInfoBuilder2
    {
        private ITrace trace;

        public string DtmRootPath { get; private set; }

        public string DtmInitData { get; private set; }

        public IStaticFunctionInformation StaticFunctions => null;

        public void Init(string dtmRootPath, string dtmInitData, ITrace trace)
        {
            DtmRootPath = dtmRootPath;
            DtmInitData = dtmInitData;
            this.trace = trace;
            trace?.TraceEvent(TraceEventType.Information, "SimDtmFdt3", "info builder initialized in " + dtmRootPath);
        }

        public DtmInfo GetDtmInfo()
        {
            var dtmRef = new DynamicClassReference(
                new AssemblyInfo
                {
                    Name = typeof(SimDtm).Assembly.GetName().Name,
                    Path = new Uri(System.IO.Path.GetDirectoryName(typeof(SimDtm).Assembly.Location) + System.IO.Path.DirectorySeparatorChar),
                    SupportedNetStandardVersions = new FdtList<TargetNetStandard> { new TargetNetStandard(new Version(2, 0)) },
                },
                typeof(SimDtm).FullName);
            return SimDtmTypes.CreateDtmInfo(dtmRef);
        }

        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult.Start(_ => SimDtmTypes.CreateSupportedTypes(), callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<TypeInfo>>(asyncResult);
        }

        /// <summary>The devices the communication DTM finds on the simulated bus identify as SimDevice3.</summary>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            if (typeId == SimDtmFdt3Ids.GatewayTypeId && busCategory != null && busCategory.ProtocolId == SimDtmFdt3Ids.SimBusProtocolId)
            {
                return new FdtList<DeviceIdentInfo> { SimDtmTypes.CreateDeviceIdentInfo() };
            }

            return new FdtList<DeviceIdentInfo>();
        }

        public byte[] GetFdtIcon(string id)
        {
            return null;
        }

        public byte[] GetFdtBitmap(string id)
        {
            return null;
        }

        public void Dispose()
        {
            trace = null;
        }
    }
}
