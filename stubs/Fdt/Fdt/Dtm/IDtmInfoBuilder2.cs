// Stand-in for the FDT 3 common components: the object the frame asks for an FDT 3 DTM's catalogue information.
using System;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace Fdt.Dtm
{
    public interface IDtmInfoBuilder2 : IDisposable
    {
        IStaticFunctionInformation StaticFunctions { get; }
        void Init(string dtmRootPath, string dtmInitData, ITrace trace);
        DtmInfo GetDtmInfo();
        IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState);
        FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult);
        FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory);
        byte[] GetFdtIcon(string id);
        byte[] GetFdtBitmap(string id);
    }
}
