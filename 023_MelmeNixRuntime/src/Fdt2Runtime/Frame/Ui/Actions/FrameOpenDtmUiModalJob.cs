/*
 * Executes a UI function modally on the DTM container and keeps the FunctionResult it returns as
 * the job's result. Exceptions from the container are wrapped in FdtOperationFailedException with
 * the original as the inner exception. FrameUi.EndOpenDtmUiModal reads this result back with an
 * as-cast to FunctionResult.
 */
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using System;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Ui.Actions
{
    /// <summary>A job to open a DTM UI modal.</summary>
    internal class FrameOpenDtmUiModalJob : AsynchronousCallbackJob
    {
        #region Fields

        private Fdt2DtmContainer     _dtmContainer;
        private UiFunction           _uiFunction;
        private FunctionResult       _result;

        #endregion

        #region Ctor

        /// <summary>Initializes an instance of type FrameOpenDtmUiModalJob.</summary>
        public FrameOpenDtmUiModalJob(BaseAspects baseAspects, Guid ownerDtmSystemTag, UiFunction uiFunction, Fdt2DtmContainer dtmContainer) : base(baseAspects, ownerDtmSystemTag)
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
                _result = _dtmContainer.ExecuteModalUiFunction(_uiFunction);
            }
            catch (Exception e)
            {
                throw new Fdt.FdtOperationFailedException("Execute the UI Function failed.", e);
            }
        }

        protected override object GetResultImpl()
        {
            // Note: return type should be FunctionResult!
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
