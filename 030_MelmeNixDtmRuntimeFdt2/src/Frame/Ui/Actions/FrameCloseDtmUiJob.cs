/*
 * Asynchronous job that asks a DTM UI container to close and records whether it did. It calls
 * BeginCloseRequest and then waits on EndCloseRequest. An InvalidOperationException from the begin
 * call counts as success, while any result other than Closed makes the result fetch throw
 * FdtCannotCloseUiException.
 */
using System;
using Fdt;
using MelmeNix.DtmRuntime.Fdt2.Project.Actions;
using JetBrains.Annotations;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Ui.Actions
{
    [PublicAPI]
    internal class FrameCloseDtmUiJob : AsynchronousCallbackJob
    {
        private IDtmUiContainerFdt2 dtmContainer;
        /// <summary>
        /// True only when closing succeeded, or when the begin call threw
        /// InvalidOperationException; it starts out false.
        /// </summary>
        private bool result;

        public FrameCloseDtmUiJob(IBaseAspects aspects, Guid dtmTag, IDtmUiContainerFdt2 uiContainer)
            : base(aspects, dtmTag)
        {
            dtmContainer = uiContainer;
        }

        protected override void ExecuteImpl()
        {
            IAsyncResult asyncResult;

            try
            {
                // Only an InvalidOperationException from this call is caught; any other exception,
                // and every exception from EndCloseRequest, propagates out of the job.
                asyncResult = dtmContainer.BeginCloseRequest(false, null, null, null);
            }
            catch (InvalidOperationException)
            {
                result = true;
                return;
            }

            // EndCloseRequest is called right after the begin call on the same thread, so this job
            // waits for the container's answer.
            CloseJobResultFdt2 closeResult = dtmContainer.EndCloseRequest(asyncResult);
            result = closeResult.Result == CloseJobResultFdt2.CloseResult.Closed;
        }

        protected override void CleanupImpl()
        {
            dtmContainer = null;
        }

        protected override object GetResultImpl()
        {
            if (!result)
            {
                // A false result is turned into an exception here, so a refused close reaches the
                // caller when the result is fetched.
                throw new FdtCannotCloseUiException();
            }

            return base.GetResultImpl();
        }
    }
}
