using System;

using Fdt;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Ui.Actions
{
    /// <summary>
    /// Asks the driver screen to close and throws when reading the result if the close was not
    /// accepted.
    /// </summary>
    internal class FrameCloseDtmUiJob : AsynchronousCallbackJob
    {
        /// <summary>
        ///     The DTM container UI
        /// </summary>
        private IDtmUiContainerFdt3 _dtmUiContainerFdt;

        /// <summary>
        ///     Determine if the dialog was closed.
        /// </summary>
        private bool _isDialogClosed;

        public FrameCloseDtmUiJob(MelmeNix.Runtime.IBaseAspects baseAspects, Guid dtmSystemTag, IDtmUiContainerFdt3 dtmUiContainerFdt)
            : base(baseAspects, dtmSystemTag)
        {
            _dtmUiContainerFdt = dtmUiContainerFdt;
        }

        /// <summary>
        ///     Executes the actual job implementation.
        /// </summary>
        protected override void ExecuteImpl()
        {
            CloseJobResultFdt3 frameCloseDtmUiResult;
            IAsyncResult asyncResult;
            try
            {
                // An InvalidOperationException from starting the request is taken to mean the
                // screen is already closed, and counts as a successful close.
                asyncResult = _dtmUiContainerFdt.BeginCloseRequest(false, null, null, null);
            }
            catch (InvalidOperationException)
            {
                _isDialogClosed = true;
                return;
            }

            // Blocks until the close request completes.
            frameCloseDtmUiResult = _dtmUiContainerFdt.EndCloseRequest(asyncResult);

            _isDialogClosed = frameCloseDtmUiResult.Result == CloseJobResultFdt3.CloseResult.Success;
        }

        /// <summary>
        ///     Cleans up results of this job and other job implementation specific to clean up.
        /// </summary>
        protected override void CleanupImpl()
        {
            // Releases only the UI container reference; the close outcome is kept for result
            // reading.
            _dtmUiContainerFdt = null;
        }

        protected override object GetResultImpl()
        {
            // Throws when the close was not accepted; otherwise defers to the base result.
            if (!_isDialogClosed)
            {
                throw new FdtCannotCloseUiException();
            }

            return base.GetResultImpl();
        }
    }
}
