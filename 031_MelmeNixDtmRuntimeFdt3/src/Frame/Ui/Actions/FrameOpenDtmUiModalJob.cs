using System;

using Fdt;
using Fdt.Dtm.Functions;

using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Ui.Actions
{
    /// <summary>
    ///     Represents the modal FdtFrameBase ui call execution.
    /// </summary>
    internal class FrameOpenDtmUiModalJob : AsynchronousCallbackJob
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
        ///     The function result.
        /// </summary>
        private FunctionResult _uiHandle;

        /// <summary>
        /// Opens a driver screen modally; the result is the function result produced when the
        /// screen finishes.
        /// </summary>
        public FrameOpenDtmUiModalJob(MelmeNix.Runtime.IBaseAspects baseAspects, Guid dtmSystemTag, UiFunction uiFunction, IDtmContainerFdt3 dtmContainerFdt)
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
                // Runs until the modal screen returns. The result may stay null if the call
                // throws.
                _uiHandle = this._dtmContainerFdt.ExecuteModalUiFunction(this._uiFunction);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as an operation failure that keeps the cause as the
                // inner exception.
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
            // Clears the inputs but keeps the function result, so the result can still be read
            // after cleanup.
            _dtmContainerFdt = null;
            _uiFunction = null;
        }
    }
}
