using System;

using Fdt;
using Fdt.Dtm.Functions;

using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Ui.Actions
{
    /// <summary>
    ///     Represents the non-modal FdtFrameBase ui call execution.
    /// </summary>
    internal class FrameOpenDtmUiJob : AsynchronousCallbackJob
    {
        /// <summary>
        ///     The DTM container UI
        /// </summary>
        private IDtmContainerFdt3 _dtmContainerFdt;

        /// <summary>
        ///     The UI function
        /// </summary>
        private UiFunction _uiFunction;

        /// <summary>
        ///     The invoke ID.
        /// </summary>
        private InvokeId _uiHandle;

        /// <summary>
        /// Opens a driver screen without waiting for it to close; the returned invoke id identifies
        /// the open screen.
        /// </summary>
        public FrameOpenDtmUiJob(MelmeNix.Runtime.IBaseAspects baseAspects, Guid dtmSystemTag, UiFunction uiFunction, IDtmContainerFdt3 dtmContainerFdt)
            : base(baseAspects, dtmSystemTag)
        {
            _uiFunction = uiFunction;
            _dtmContainerFdt = dtmContainerFdt;
        }

        /// <summary>
        ///     Executes the actual job implementation.
        /// </summary>
        protected override void ExecuteImpl()
        {
            try
            {
                // The false flag is passed through to the container unchanged, and the call
                // returns a Guid for the opened screen.
                var ocidGuid = this._dtmContainerFdt.ExecuteUiFunctionSync(_uiFunction, false);
                // Wraps the returned Guid as the invoke id handed back to the caller.
                _uiHandle = new InvokeId(ocidGuid);
            }
            catch (Exception ex)
            {
                // Any failure, including a null container after cleanup, surfaces as an operation
                // failure that keeps the cause.
                throw new FdtOperationFailedException("Invoking the UI function failed.", ex);
            }
        }

        protected override object GetResultImpl()
        {
            return _uiHandle;
        }

        /// <summary>
        ///     Cleans up results of this job and other job implementation specific to clean up.
        /// </summary>
        protected override void CleanupImpl()
        {
            // Clears the references so the job holds neither the container nor the function after
            // it is done.
            _dtmContainerFdt = null;
            _uiFunction = null;
        }
    }
}
