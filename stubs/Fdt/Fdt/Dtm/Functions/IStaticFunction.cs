// Stand-in for the FDT 2 common components: a function of a DTM that runs without a DTM instance.
using System;
using Fdt.Frame;

namespace Fdt.Dtm.Functions
{
    public interface IStaticFunction
    {
        void Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel);
        IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> functionArguments, ProgressCallback progress, AsyncCallback callback, object asyncState);
        void CancelExecute(IAsyncResult asyncResult);
        FunctionResult EndExecute(IAsyncResult asyncResult);
        IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState);
        void EndRelease(IAsyncResult asyncResult);
    }
}
