/*
 * Wraps an IDtmInfoBuilder so that every member reaches the wrapped object through a helper made
 * by InfrastructureService. StaticFunctions uses a property interactor, the plain methods use a
 * synchronous call interactor, and the Begin/End pair uses an async call interactor. The async
 * helper is itself handed back as the IAsyncResult, and EndGetSupportedTypes recovers it with
 * CheckAsyncResult, completes the call and disposes it. Dispose forwards to the wrapped object and
 * then releases a reference on the invoke job handler. No events are forwarded.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmInfoBuilderInteractor : Interactor<IDtmInfoBuilder>, IDtmInfoBuilder
    {
		#region Properties

		public IStaticFunctionInformation StaticFunctions
		{
			get
			{
				// A new helper is made on every read and is given the property name along with a
				// delegate that reads the wrapped value.
				IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
				return interactionHelper.PropertyGet("StaticFunctions", () => WrappedObject.StaticFunctions);
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// This is an explicit implementation, so only callers holding the object as IDisposable
		/// can reach it.
		/// </summary>
		void IDisposable.Dispose()
		{
			try
			{
				var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

				interactionHelper.MethodCall(WrappedObject.Dispose);
			}
			finally
			{
				// This sits in finally so the reference count drops even when the wrapped Dispose
				// throws.
				InfrastructureService.InvokeJobHandler.DecrementReferenceCounter();
			}
		}

		public DtmInfo GetDtmInfo()
		{
			var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

			return interactionHelper.MethodCall(WrappedObject.GetDtmInfo);
		}

		public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
		{
			var interactionHelper = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

			interactionHelper.BeginXyzPa(WrappedObject.BeginGetSupportedTypes, progress, callback, asyncState);

			// The caller must pass this same object to EndGetSupportedTypes, which checks it with
			// CheckAsyncResult.
			return interactionHelper;
		}

		public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
		{
			var interactionHelper = CheckAsyncResult(asyncResult);

			FdtList<TypeInfo> result = interactionHelper.EndXyz(WrappedObject.EndGetSupportedTypes);

			// The helper is disposed only after the result has been read, so each helper serves
			// one Begin/End pair.
			interactionHelper.Dispose();

			return result;
		}

		public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid dtmDeviceTypeId, BusCategory busCategory)
		{
			var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

			return interactionHelper.MethodCall(WrappedObject.GetDeviceIdentInfo, dtmDeviceTypeId, busCategory);
		}

		public System.Drawing.Icon GetFdtIcon(string id)
		{
			var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

			return interactionHelper.MethodCall(WrappedObject.GetFdtIcon, id);
		}

		public System.Drawing.Bitmap GetFdtBitmap(string id)
		{
			var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

			return interactionHelper.MethodCall(WrappedObject.GetFdtBitmap, id);
		}

		public void Init(string dtmRootPath, string dtmInitData, Fdt.Frame.ITrace trace)
		{
			var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

			interactionHelper.MethodCall(WrappedObject.Init, dtmRootPath, dtmInitData, trace);
		}

		#endregion

		#region Event Handling

		protected override void AddEventHandlers()
		{
		}

		protected override void RemoveEventHandlers()
		{
		}

		#endregion
	}
}
