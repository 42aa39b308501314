/*
 * Closes one open DTM user interface by asking its UI container to close, waiting for the outcome
 * and recording whether it closed. ExecuteImpl only records the outcome. GetResultImpl turns a
 * refused close into FdtCannotCloseUiException, so the failure shows up when the result is
 * fetched.
 */
using System;

using Fdt;


using MelmeNix.Runtime;
using MelmeNix.Runtime.Fdt2Runtime.Project.Actions;
using MelmeNix.Runtime.Fdt2Runtime.Project.Ui;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Ui.Actions
{
    /// <summary>A job to close a DTM UI.</summary>
    internal class FrameCloseDtmUiJob : AsynchronousCallbackJob
    {
        #region Fields

        private Fdt2UiContainer      _uiContainer;
        /// <summary>
        /// True only when the UI ended up closed, either because it was already closed before the
        /// request or because the close request reported Closed.
        /// </summary>
        private bool                 _closed;

        #endregion

        #region Ctor

        /// <summary>Initializes an instance of type FrameCloseDtmUiJob.</summary>
        public FrameCloseDtmUiJob(BaseAspects baseAspects, Guid ownerDtmSystemTag, Fdt2UiContainer uiContainer) : base(baseAspects, ownerDtmSystemTag)
        {
            _uiContainer  = uiContainer;
        }

        #endregion

        #region Job

        protected override void ExecuteImpl()
        {
            IAsyncResult asyncResult;
            try
            {
                // request close the UI
                asyncResult = _uiContainer.BeginCloseRequest(false, null, null, null);
            }
            catch (InvalidOperationException)
            {
                // the UI closed event has been fired before we can request for close it
                _closed = true;
                return;
            }
            
            // wait for close
            Fdt2CloseJobResult jobResult = _uiContainer.EndCloseRequest(asyncResult);

            // Any CloseResult other than Closed leaves _closed false, which makes GetResultImpl
            // throw.
            _closed = (jobResult.Result == Fdt2CloseJobResult.CloseResult.Closed);
        }

        protected override void CleanupImpl()
        {
            _uiContainer  = null;
        }

        protected override object GetResultImpl()
        {
            if (!_closed)
            {
                throw new FdtCannotCloseUiException();
            }

            return base.GetResultImpl();
        }


        #endregion
    }
}
