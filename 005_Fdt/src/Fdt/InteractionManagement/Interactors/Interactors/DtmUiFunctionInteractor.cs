/*
 * Wraps an IDtmUiFunction object as a root interactor. Its two properties are read and written
 * through property interactors, and its init and close sequences run through asynchronous call
 * interactors, all created per call from the InfrastructureService. Each Begin method returns the
 * call interactor as the IAsyncResult that the matching End method must receive; End checks it,
 * completes the wrapped End call and disposes it. As a RootInteractor it is also IDisposable, and
 * disposing it terminates the interactors it created.
 */
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmUiFunctionInteractor : RootInteractor<IDtmUiFunction>, IDtmUiFunction
	{
		#region Properties
		/// <summary>The label for the DTM UI displayed by the host application as the DTM UI window label.</summary>
		public string DtmSystemGuiLabel
		{
			get
			{
				// A new property interactor is created for each get or set; none is kept between
				// calls.
				var propertyCall = InfrastructureService.CreatePropertyInteractor(this);
				return propertyCall.PropertyGet("DtmSystemGuiLabel", delegate
				{
					return WrappedObject.DtmSystemGuiLabel;
				});
			}
			set
			{
				var propertyCall = InfrastructureService.CreatePropertyInteractor(this);
				// The new value is passed as the last argument and reaches the wrapped property
				// only through the delegate's parameter.
				propertyCall.PropertySet("DtmSystemGuiLabel", delegate(string newValue)
				{
					WrappedObject.DtmSystemGuiLabel = newValue;
				}, value);
			}
		}

		/// <summary>The frame sets here the required level of diagnostic traces for the DTM UI.</summary>
		public TraceEventType TraceLevel
		{
			get
			{
				var propertyCall = InfrastructureService.CreatePropertyInteractor(this);
				return propertyCall.PropertyGet("TraceLevel", delegate
				{
					return WrappedObject.TraceLevel;
				});
			}
			set
			{
				var propertyCall = InfrastructureService.CreatePropertyInteractor(this);
				propertyCall.PropertySet("TraceLevel", delegate(TraceEventType newValue)
				{
					WrappedObject.TraceLevel = newValue;
				}, value);
			}
		}

		#endregion

		#region Methods
		public System.IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, TypeInfo dtmTypeInfo, IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, IFrame frame, CloseMeRequestHandler closeMeRequestCallback, System.Guid invokeId, bool showIdentificationArea, ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			var asyncCall = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// All thirteen arguments are forwarded unchanged, in the order of the wrapped
			// BeginInit signature.
			asyncCall.BeginXyzPa(WrappedObject.BeginInit, dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);
			return asyncCall;
		}

		public void EndInit(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			// EndInit returns no result, yet the call interactor is still disposed once the
			// wrapped EndInit returns.
			asyncCall.EndXyz(WrappedObject.EndInit);
			asyncCall.Dispose();
			return;
		}

		public System.IAsyncResult BeginClose(ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			var asyncCall = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			asyncCall.BeginXyzPa(WrappedObject.BeginClose, progress, callback, asyncState);
			return asyncCall;
		}

		public FunctionResult EndClose(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			var result = asyncCall.EndXyz(WrappedObject.EndClose);
			asyncCall.Dispose();
			return result;
		}
		#endregion

		protected override void AddEventHandlers()
		{
		}

		protected override void RemoveEventHandlers()
		{
		}
	}
}
