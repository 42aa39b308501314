// Stand-in FDT 2 DTM: the static function (IStaticFunction) of the stand-in DTM.
using System;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Frame;

namespace SimDtmFdt2
{
    /// <summary>
    /// Function 1, "self test", runs ten device steps with progress and can be cancelled;
    /// its result is the number of steps run. Other function ids are refused.
    /// </summary>
    public sealed class SimStaticFunction : IStaticFunction
    {
        public const int SelfTestFunctionId = 1;
        public const int SelfTestSteps = 10;
        private const int StepMilliseconds = 30;

        public Guid StaticFunctionTag { get; private set; }

        public string DtmRootPath { get; private set; }

        public void Init(Guid staticFunctionTag, string dtmRootPath, ITrace trace, TraceEventType traceLevel)
        {
            StaticFunctionTag = staticFunctionTag;
            DtmRootPath = dtmRootPath;
        }

        public IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> functionArguments, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<FunctionResult>.Start(
                operation =>
                {
                    if (functionId != SelfTestFunctionId)
                    {
                        throw new FdtInvalidValueException("Unknown function " + functionId + ".");
                    }
                    for (int step = 1; step <= SelfTestSteps; step++)
                    {
                        operation.Pause(StepMilliseconds);
                        if (progress != null)
                        {
                            progress(new ProgressInfo(step * 100 / SelfTestSteps) { Message = "Self test step " + step }, asyncState);
                        }
                    }
                    return new FunctionResult { ResultParameters = new FdtList<FunctionArgument> { new FunctionArgument(functionId, SelfTestSteps.ToString()) } };
                },
                callback,
                asyncState);
        }

        public void CancelExecute(IAsyncResult asyncResult)
        {
            SimAsyncResult<FunctionResult>.Cancel(asyncResult);
        }

        public FunctionResult EndExecute(IAsyncResult asyncResult)
        {
            return SimAsyncResult<FunctionResult>.End(asyncResult);
        }

        public IAsyncResult BeginRelease(ProgressCallback progressCallback, AsyncCallback callback, object asyncState)
        {
            return SimAsyncResult<object>.Start(operation => null, callback, asyncState);
        }

        public void EndRelease(IAsyncResult asyncResult)
        {
            SimAsyncResult<object>.End(asyncResult);
        }
    }
}
