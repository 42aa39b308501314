// Stand-in for the FDT 3 common components: a DTM's static function object (runs a function of a device that is not
// in the project, e.g. one found by a scan).
using System;
using Fdt.Dtm.Network;
using Fdt.Frame;

namespace Fdt.Dtm.Functions
{
    public interface IStaticFunction2
    {
        /// <summary>Set the object up for the device at <paramref name="addressInfo"/> behind <paramref name="channel"/>.</summary>
        void Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel, ICommunicationChannelProxy channel, AddressInfo addressInfo, FdtList<NetworkDataItem> networkDataItems);

        IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> inputArguments, ProgressCallback progress, AsyncCallback callback, object asyncState);

        void CancelExecute(IAsyncResult asyncResult);

        FunctionResult EndExecute(IAsyncResult asyncResult);

        IAsyncResult BeginRelease(ProgressCallback progress, AsyncCallback callback, object asyncState);

        void EndRelease(IAsyncResult asyncResult);
    }
}
