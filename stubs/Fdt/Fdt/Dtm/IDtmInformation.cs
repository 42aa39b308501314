// Stand-in for the FDT 2 common components: what a DTM tells about itself and its device types.
using System;
using System.Drawing;

namespace Fdt.Dtm
{
    public interface IDtmInformation
    {
        DtmInfo GetDtmInfo();
        IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState);
        FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult);
        FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory);
        Icon GetFdtIcon(string id);
        Bitmap GetFdtBitmap(string id);
    }
}
