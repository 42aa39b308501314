/*
 * Runs a DTM UI function as an asynchronous callback job. ExecuteImpl calls the container
 * synchronously and wraps the returned Guid in an InvokeId, and GetResultImpl hands that InvokeId
 * back as the job result.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Ui.Actions
{
    /// <summary>
    /// This class is used in the Frame to open the Dtm UI in a Thread.
    /// </summary>
    internal class FrameOpenDtmUiJob : AsynchronousCallbackJob
    {
        #region ctr

        public FrameOpenDtmUiJob(IBaseAspects uiHost, Guid requestId, UiFunction function, IDtmContainerFdt2 dtm)
             : base(uiHost, requestId)
        {
            _uiFunction = function;
            _dtmContainer = dtm;
        }

        #endregion

        #region AsynchronousJob overrides

        ///<inheritdoc/>
        protected override void ExecuteImpl()
        {
            try
            {
                // The second argument is passed as false. Any failure is rethrown as
                // FdtOperationFailedException with the original as the inner exception, and
                // _invokeId then stays null.
                var invokeIdGuid = _dtmContainer.ExecuteUiFunctionSync(_uiFunction, false);
                _invokeId = new InvokeId(invokeIdGuid);
            }
            catch (Exception ex)
            {
                throw new FdtOperationFailedException("Error executing the Ui function", ex);
            }
        }

        ///<inheritdoc/>
        protected override Object GetResultImpl()
        {
            return _invokeId;
        }

        ///<inheritdoc/>
        protected override void CleanupImpl()
        {
            // Only the inputs are released; _invokeId is kept, so the result can still be read
            // after cleanup.
            _dtmContainer = null;
            _uiFunction = null;
        }

        #endregion

        #region private members

        private UiFunction _uiFunction;
        private IDtmContainerFdt2 _dtmContainer;
        private InvokeId _invokeId;
        #endregion
    }
}
