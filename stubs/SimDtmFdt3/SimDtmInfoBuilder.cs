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
            return SimAsyncResult.Start(_ => new FdtList<TypeInfo> { SimDtmTypes.CreateDeviceTypeInfo() }, callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return SimAsyncResult.End<FdtList<TypeInfo>>(asyncResult);
        }

        /// <summary>The device has no devices below it (it has no master bus category): none.</summary>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return null;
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
