// Stand-in for the FDT 2 common components: customizing which data of a DTM is accessible.
using System;
using Fdt.Dtm.DataAccess;

namespace Fdt.Dtm.AccessControl
{
    public interface ICustomConfiguration
    {
        IAsyncResult BeginGetAllDataInfo(AsyncCallback callback, object asyncState);
        DataInfo EndGetAllDataInfo(IAsyncResult asyncResult);
        IAsyncResult BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState);
        void EndEnableParameters(IAsyncResult asyncResult);
    }
}
