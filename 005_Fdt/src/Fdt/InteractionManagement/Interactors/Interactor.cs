using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
	internal abstract class Interactor<T> : InteractorBase where T : class
	{
		private T _wrappedObject;

		/// <summary>
		/// A null wrapped object is reported as a call after Dispose, so every forwarded call on
		/// such an interactor throws InvalidOperationException.
		/// </summary>
		protected T WrappedObject
		{
			get
			{
				if (_wrappedObject == null)
				{
					throw new InvalidOperationException(InteractionManagerResource.InvalidOperationExceptionCallingDtmAfterExecutingDispose);
				}
				return _wrappedObject;
			}
		}

		/// <summary>
		/// Checks and casts an IAsyncResult isntance to an IAsyncCallInteractor
		/// </summary>
		/// <param name="asyncResult">The IAsyncResult instance to check and cast</param>
		/// <returns>The converted IAsyncCallInteractor instance</returns>
		protected static IAsyncCallInteractor CheckAsyncResult(IAsyncResult asyncResult)
		{
			if (asyncResult == null)
			{
				throw new ArgumentNullException("asyncResult");
			}

			// Only async results made by the interaction manager carry the state needed for End
			// and Cancel; any other IAsyncResult throws ArgumentException.
			if (!(asyncResult is IAsyncCallInteractor iAsyncCallInteractor)) // only objects created by Interaction Manager are allowed
			{
				throw new ArgumentException(InteractionManagerResource.ArgumentExceptionProvidedIAsyncResultIsWrongType);
			}
			return iAsyncCallInteractor;
		}

		internal override bool WrappedObjectEquals(object compare)
		{
			return Equals(_wrappedObject, compare);
		}

		internal override Type WrappedInterface => typeof(T);

		internal override string InterfaceName => typeof(T).Name;

		/// <summary>
		/// Throws a null reference if read before Initialize has set the wrapped object.
		/// </summary>
		internal override Type WrappedObjectType => _wrappedObject.GetType();

		/// <summary>
		/// Initializes needed member variables (separate method as constructor is not allowed to take parameters in this case)
		/// </summary>
		/// <param name="wrappedObject">The object to wrap</param>
		/// <param name="infrastructureService">Service to provide infrastructure used by interactors (only needed for the first initialization if the first object is not the root)</param>
		/// <param name="parent">Parent of interactor</param>
		internal void Initialize(T wrappedObject, IInfrastructureService infrastructureService, InteractorBase parent)
		{
			if (wrappedObject == null)
			{
				throw new ArgumentNullException("wrappedObject");
			}

			// Set before the base Initialize, because that call subscribes events through
			// WrappedObject, which would throw while it is still null.
			_wrappedObject = wrappedObject;
			Initialize(infrastructureService, parent);
		}
	}
}
