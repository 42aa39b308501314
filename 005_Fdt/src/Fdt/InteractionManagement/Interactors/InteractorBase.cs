using System;
using System.Collections.Generic;
using System.Linq;

namespace Fdt.InteractionManagement.Interactors
{
	/// <summary>
	/// Base of every wrapper. Each interactor keeps the child interactors it handed out so
	/// Terminate can unhook their events recursively and Wrap can return the same wrapper for the
	/// same object and interface.
	/// </summary>
	internal abstract class InteractorBase
	{
		private readonly List<InteractorBase> _createdInteractors;
		private readonly object _interactorsLock;
		private bool _isInitialized;
		private uint _interactorId;
		private IInfrastructureService _infrastructureService;
		private InteractorBase _parent;
		internal abstract string InterfaceName { get; }
		internal abstract Type WrappedObjectType { get; }
		internal abstract Type WrappedInterface { get; }

		internal abstract bool WrappedObjectEquals(object compare);
		protected abstract void RemoveEventHandlers();

		protected abstract void AddEventHandlers();

		internal InteractorBase()
		{
			_isInitialized = false;
			_createdInteractors = new List<InteractorBase>();
			_interactorsLock = new object();
		}

		internal virtual DtmInteractor Root
		{
			get
			{
				// Only a root overrides this; a non-root interactor whose parent was never set
				// fails here with a null reference.
				return _parent.Root;
			}
		}

		internal uint InteractorId
		{
			get
			{
				return _interactorId;
			}
		}

		internal IInfrastructureService InfrastructureService
		{
			get
			{
				return _infrastructureService;
			}
		}

		/// <summary>
		/// Cleans up all interactors
		/// </summary>
		public void Terminate()
		{
			// Detaches from the wrapped object's events before the children are torn down, so no
			// event is forwarded through a half-terminated tree.
			RemoveEventHandlers();
			lock (_interactorsLock)
			{
				foreach (var interactor in _createdInteractors)
				{
					// Skips itself to avoid endless recursion if it ever appears in its own list.
					if (interactor != null && interactor != this)
					{
						interactor.Terminate();
					}
				}
				// Clearing means a later Wrap call builds new child interactors instead of reusing
				// terminated ones.
				_createdInteractors.Clear();
			}
		}

		/// <summary>
		/// Creates (or retrieves an existing interactor)
		/// </summary>
		/// <param name="actualObject">The object to wrap</param>
		/// <param name="fdtInterfaceType">The type of the interface to wrap</param>
		/// <param name="infrastructureService">Service to provide infrastructure used by interactors</param>
		/// <returns>An interactor implementing the specified interface</returns>
		internal static object CreateInitialWrapper(object actualObject, Type fdtInterfaceType, IInfrastructureService infrastructureService)
		{
			if (actualObject == null)
			{
				throw new ArgumentNullException("actualObject");
			}

			if (infrastructureService == null)
			{
				throw new ArgumentNullException("infrastructureService");
			}

			// if the object is already wrapped (i.e. the getComponent function IDtmUiDevicePlugList::ElementAt is called (which is unusual but also possible)),
			//return the object
			if (actualObject is InteractorBase)
			{
				// An object that is already an interactor is returned as is, so it is never
				// wrapped twice.
				return actualObject;
			}

			// The initial wrapper has no parent and is not tracked in any child list.
			return InteractorFactory.CreateInteractor(actualObject, fdtInterfaceType, infrastructureService, null);
		}

		/// <summary>
		/// Creates (or retrieves an existing interactor)
		/// </summary>
		/// <param name="originalObject">The object to wrap</param>
		/// <param name="interfaceType">The type of the interface to wrap</param>
		/// <param name="infrastructureService">Service to provide infrastructure used by interactors</param>
		/// <returns>An interactor implementing the specified interface</returns>
		internal object Wrap(object originalObject, Type interfaceType, IInfrastructureService infrastructureService)
		{
			lock (_interactorsLock)
			{
				// Reuse needs both the same wrapped object and the same interface type; one object
				// exposed under two interfaces gets two interactors.
				if (_createdInteractors.FirstOrDefault(it => it.WrappedObjectEquals(originalObject) && it.WrappedInterface == interfaceType) is InteractorBase existingInteractor)
				{
					return existingInteractor;
				}

				// The lock spans lookup and creation, so two threads wrapping the same object get
				// one shared interactor.
				var interactor = InteractorFactory.CreateInteractor(originalObject, interfaceType, infrastructureService, this);
				_createdInteractors.Add(interactor);
				return interactor;
			}
		}

		/// <summary>
		/// Initializes needed member variables (separate method as constructor is not allowed to take parameters in this case)
		/// </summary>
		/// <param name="infrastructureService">Service to provide infrastructure used by interactors (only needed for the first initialization if the first object is not the root)</param>
		/// <param name="parent">Parent of interactor</param>
		internal virtual void Initialize(IInfrastructureService infrastructureService, InteractorBase parent)
		{
			if (infrastructureService == null)
			{
				throw new ArgumentNullException("infrastructureService");
			}

			// Id, service and parent are fixed on the first call only; later calls keep them and
			// just reattach event handlers.
			if (!_isInitialized)
			{
				_interactorId = infrastructureService.GenerateInteractionId;
				_infrastructureService = infrastructureService;
				_parent = parent;
				_isInitialized = true;
			}

			// Runs on every call, so calling Initialize twice without Terminate in between
			// subscribes the handlers twice.
			AddEventHandlers();
		}
	}
}
