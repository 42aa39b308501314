using System;

namespace MelmeNix.DtmRuntime.Fdt3.Project.Actions
{
    /// <summary>
    /// Closes a user interface of an FDT 3 DTM and waits for the outcome.
    /// </summary>
    internal class DtmUiContainerAsyncCloseJobFdt3
    {
        private readonly IDtmUiContainerFdt3 dtmUiContainer;
        private IAsyncResult endCloseResult;
        private Action<CloseJobResultFdt3> asyncFinish;
        private CloseJobResultFdt3 finishResult;

        internal DtmUiContainerAsyncCloseJobFdt3(IDtmUiContainerFdt3 dtmUiContainer)
        {
            this.dtmUiContainer = dtmUiContainer;
        }

        internal void Start(bool force, Action<CloseJobResultFdt3> asyncFinished = null)
        {
            // The callback is stored before BeginCloseRequest, because InternalEndCloseRequest may run before that call
            // returns.
            asyncFinish = asyncFinished;
            endCloseResult = dtmUiContainer.BeginCloseRequest(force, null, InternalEndCloseRequest, null);
        }

        internal CloseJobResultFdt3 WaitForFinish()
        {
            return FinishEndCloseResult(endCloseResult);
        }

        private void InternalEndCloseRequest(IAsyncResult result)
        {
            if (asyncFinish != null)
            {
                asyncFinish(FinishEndCloseResult(result));
            }
        }

        private CloseJobResultFdt3 FinishEndCloseResult(IAsyncResult result)
        {
            // The first result is kept, so the callback and WaitForFinish both get it while EndCloseRequest runs once.
            return finishResult ?? (finishResult = dtmUiContainer.EndCloseRequest(result));
        }
    }
}
