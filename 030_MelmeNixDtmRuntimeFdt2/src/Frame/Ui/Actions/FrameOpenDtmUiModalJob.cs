/*
 * Runs a DTM UI function modally as an asynchronous callback job. ExecuteImpl stores whatever
 * ExecuteModalUiFunction returns, and GetResultImpl passes that object back unchanged as the job
 * result.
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
    internal class FrameOpenDtmUiModalJob : AsynchronousCallbackJob
    {
        #region ctr

        public FrameOpenDtmUiModalJob(IBaseAspects uiHost, Guid requestId, UiFunction function, IDtmContainerFdt2 dtm)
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
                // Any exception is wrapped in FdtOperationFailedException with the original kept
                // as the inner exception, and _result then stays null.
                _result = _dtmContainer.ExecuteModalUiFunction(_uiFunction);
            }
            catch (Exception ex)
            {
                throw new FdtOperationFailedException("Error executing the Ui function", ex);
            }
        }

        ///<inheritdoc/>
        protected override Object GetResultImpl()
        {
            return _result;
        }

        ///<inheritdoc/>
        protected override void CleanupImpl()
        {
            // Clearing the container and the function drops those references; _result is not
            // cleared, so it can still be read after cleanup.
            _dtmContainer = null;
            _uiFunction = null;
        }

        #endregion

        #region private members

        private UiFunction _uiFunction;
        private IDtmContainerFdt2 _dtmContainer;
        private Object _result;

        #endregion
    }
}
