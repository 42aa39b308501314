/*
 * Runs a UI function on the DTM container synchronously within the job and hands back the
 * resulting invoke ID, wrapped as an Fdt.InvokeId. Any exception from the container is rethrown as
 * FdtOperationFailedException with the original as the inner exception.
 */
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using System;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Ui.Actions
{
    /// <summary>A job to open a DTM UI.</summary>
    internal class FrameOpenDtmUiJob : AsynchronousCallbackJob
    {
        #region Fields

        private Fdt2DtmContainer     _dtmContainer;
        private UiFunction           _uiFunction;
        private Fdt.InvokeId          _result;

        #endregion

        #region Ctor

        /// <summary>Initializes an instance of type FrameOpenDtmUiJob.</summary>
        public FrameOpenDtmUiJob(BaseAspects baseAspects, Guid ownerDtmSystemTag, UiFunction uiFunction, Fdt2DtmContainer dtmContainer) : base(baseAspects, ownerDtmSystemTag)
        {
            _uiFunction   = uiFunction;
            _dtmContainer = dtmContainer;
        }

        #endregion

        #region Job

        protected override void ExecuteImpl()
        {
            try
            {
                Guid invokeId = _dtmContainer.ExecuteUiFunctionSync(_uiFunction, false); // we are sync already
                _result = new Fdt.InvokeId(invokeId);
            }
            catch (Exception e)
            {
                // Callers only ever see FdtOperationFailedException from this step, so the actual
                // cause has to be read from InnerException.
                throw new Fdt.FdtOperationFailedException("Execute the UI Function failed.", e);
            }
        }

        protected override object GetResultImpl()
        {
            return _result;
        }

        protected override void CleanupImpl()
        {
            // _result is not cleared here, unlike the container and function references.
            _dtmContainer = null;
            _uiFunction   = null;
        }

        #endregion
    }
}
