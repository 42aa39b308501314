/*
 * Closes a web UI asynchronously by invoking a caller-supplied trigger and records the outcome in
 * a CloseJobResultFdt3. Result starts as None until Execute runs. A successful trigger gives
 * Success, with the returned string converted to a FunctionResult and CloseHost set. Any exception
 * is recorded with its message as CannotCloseUi or RuntimeError, and CloseHost then follows the
 * force flag.
 */
using System;
using MelmeNix.Runtime.Utilities.AsyncCall;
using MelmeNix.Runtime.Utilities.Fdt3;
using Fdt;
using Fdt.Dtm.Functions;

namespace MelmeNix.DtmRuntime.Fdt3.Project.Actions
{
	internal class WebUiFunctionCloseJob: AsyncJobBase
	{
		#region Fields

		private CloseJobResultFdt3 mResult;
		private Func<string> mTriggerClose;
		private bool mForce;

		#endregion

		#region Constructors

		public WebUiFunctionCloseJob(Func<string> triggerClose, bool force, AsyncCallback callback, object userCallbackState)
			: base(callback, userCallbackState)
		{
			if (triggerClose == null)
				throw new ArgumentNullException("triggerClose");
			mTriggerClose = triggerClose;
			mForce = force;
			mResult = new CloseJobResultFdt3()
			{
				Result = CloseJobResultFdt3.CloseResult.None
			};
        }

        /// <summary>
        /// This overload leaves the trigger unset, so Execute records a runtime error in Result
        /// on an instance built this way.
        /// </summary>
        public WebUiFunctionCloseJob(bool force, ProgressCallback progressCallback, AsyncCallback userCallback, object userCallbackState)
                                    : base(userCallback, userCallbackState)
        {
			mForce = force;
			mResult = new CloseJobResultFdt3()
			{
				Result = CloseJobResultFdt3.CloseResult.None
			};
        }

        /// <summary>
        /// Determines, whether the WebUiContainer has been forced to close.
        /// </summary>
        public bool Force
		{
			get { return mForce; }
		}

		public CloseJobResultFdt3 Result
		{
			get { return mResult; }
		}

        #endregion

        #region Methods

        protected override void Execute()
		{
            try
            {
				// The conversion catches its own deserialization errors, so exceptions reaching
				// the handlers below come from the trigger itself.
				mResult.FunctionResult = this.ToFunctionResult(mTriggerClose.Invoke());
                mResult.Result = CloseJobResultFdt3.CloseResult.Success;
                mResult.CloseHost = true;
            }
            catch (FdtCannotCloseUiException ce)
            {
                mResult.Result = CloseJobResultFdt3.CloseResult.CannotCloseUi;
				mResult.Info = ce.Message;
				// A refused close still closes the host when force was requested; otherwise
				// CloseHost keeps its prior value.
				mResult.CloseHost = mForce;
			}
            catch (Exception e)
            {
                mResult.Result = CloseJobResultFdt3.CloseResult.RuntimeError;
				mResult.Info = e.Message;
				mResult.CloseHost = mForce;
			}
		}

		/// <summary>
		/// Null stays null and an empty string gives an empty FunctionResult. Anything else is
		/// deserialized; if that fails, the raw text, e.g. "abc", is wrapped as a single
		/// FunctionArgument at index 0.
		/// </summary>
		private FunctionResult ToFunctionResult(string serializedFunctionResult)
		{
			if (serializedFunctionResult == null)
				return null;

			if (serializedFunctionResult == string.Empty)
				return new FunctionResult();

			try
			{
				return MelmeNix.Runtime.Persistence.Utilities.SimpleSerializer.Deserialize<FunctionResult>(serializedFunctionResult);
			}
			catch (Exception)
			{
				//dtm has returned a non serialized string, so build a FunctionResult on the fly
				return new FunctionResult()
				{
					ResultParameters = new FdtList<FunctionArgument>(new FunctionArgument(0, serializedFunctionResult))
				};
			}
		}

		#endregion
	}
}
