namespace Fdt.InteractionManagement
{
    using Fdt.InteractionManagement.InvocationThreads;
    using Fdt.InteractionManagement.Logging;
    using Fdt.InteractionManagement.Interactors;
    using Fdt.InteractionManagement.Interactors.MethodInteractors;

    /// <summary>
    /// The infrastructure service.
    /// </summary>
    internal class InfrastructureService : IInfrastructureService, IInteractionIdGenerator
    {
        /// <summary>
        /// The interaction id generator.
        /// </summary>
        private readonly IInteractionIdGenerator _interactionIdGenerator;

        /// <summary>
        /// The invoke job handler.
        /// </summary>
        private readonly IInvokeJobHandler _jobHandler;

        /// <summary>
        /// The logging service.
        /// </summary>
        private readonly ILoggingService _loggingService;

        /// <summary>
        /// Initializes a new instance of the <see cref="InfrastructureService"/> class.
        /// </summary>
        /// <param name="loggingService">The logging service.</param>
        /// <param name="interactionIdGenerator">The interaction id generator.</param>
        /// <param name="jobHandler">The invoke job handler.</param>
        /// <param name="uiThreadId">The id of the user interface thread.</param>
        internal InfrastructureService(ILoggingService loggingService, IInteractionIdGenerator interactionIdGenerator, IInvokeJobHandler jobHandler, int? uiThreadId)
        {
            _loggingService = loggingService;
            _interactionIdGenerator = interactionIdGenerator;
            _jobHandler = jobHandler;
            UserInterfaceThreadId = uiThreadId;
        }

        /// <summary>
        /// Gets the a new generated interaction id.
        /// </summary>
        public uint GenerateInteractionId
        {
            get
            {
                // Delegates to the injected generator; every read of this property consumes a new
                // id.
                return _interactionIdGenerator.GenerateInteractionId;
            }
        }

        /// <summary>
        /// Gets the logging service.
        /// </summary>
        public ILoggingService Log
        {
            get
            {
                return _loggingService;
            }
        }

        /// <summary>
        /// Gets the invoke job handler.
        /// </summary>
        public IInvokeJobHandler InvokeJobHandler
        {
            get
            {
                return _jobHandler;
            }
        }

        /// <summary>
        /// Gets the id of the user interface thread.
        /// </summary>
        public int? UserInterfaceThreadId { get; private set; }

        /// <summary>
        /// Creates an asynchronous call interactor.
        /// </summary>
        /// <param name="caller">The name of the interactor.</param>
        /// <param name="progress">The progress delegate.</param>
        /// <param name="callback">The callback delegate.</param>
        /// <param name="asyncState">The async state.</param>
        /// <returns>An asynchronous call interactor.</returns>
        public IAsyncCallInteractor CreateAsyncCallInteractor(InteractorBase caller, ProgressCallback progress, System.AsyncCallback callback, object asyncState)
        {
             // Passes itself as the infrastructure, so each interactor it creates shares this
             // instance's logging, id generation and job handler.
             return new AsyncCallInteractor(this, caller, progress, callback, asyncState);
        }

        /// <summary>
        /// Creates an asynchronous call interactor.
        /// </summary>
        /// <typeparam name="T">
        /// The type of return value.
        /// </typeparam>
        /// <param name="caller">The caller.</param>
        /// <param name="progress">The progress delegate.</param>
        /// <param name="callback">The callback delegate.</param>
        /// <param name="asyncState">The async state.</param>
        /// <returns>An asynchronous call interactor.</returns>
        public IAsyncCallInteractor CreateAsyncCallInteractor<T>(InteractorBase caller, ProgressCallback<T> progress, System.AsyncCallback callback, object asyncState) where T : class
        {
             // Same as the non-generic overload except that the progress delegate carries a typed
             // value.
             return new AsyncCallInteractor<T>(this, caller, progress, callback, asyncState);
        }

        /// <summary>
        /// Creates a synchronous call interactor.
        /// </summary>
        /// <param name="caller">The caller.</param>
        /// <returns>A synchronous call interactor.</returns>
        public ISynchronousCallInteractor CreateSynchronousCallInteractor(InteractorBase caller)
        {
            return new SynchronousCallInteractor(this, caller);
        }

        /// <summary>
        /// Creates a synchronous call interactor.
        /// </summary>
        /// <param name="interactorId">The interactor id.</param>
        /// <param name="interfaceName">The interface name.</param>
        /// <returns>A synchronous call interactor.</returns>
        public ISynchronousCallInteractor CreateSynchronousCallInteractor(uint interactorId, string interfaceName)
        {
            // This overload takes an explicit id and interface name in place of a caller
            // interactor.
            return new SynchronousCallInteractor(this, interactorId, interfaceName);
        }

        /// <summary>
        /// Creates a property interactor.
        /// </summary>
        /// <param name="caller">The caller.</param>
        /// <returns>A property interactor.</returns>
        public IPropertyInteractor CreatePropertyInteractor(InteractorBase caller)
        {
            return new PropertyInteractor(this, caller);
        }

        /// <summary>
        /// Creates a property interactor.
        /// </summary>
        /// <param name="interactorId">The interactor id.</param>
        /// <param name="interfaceName">The interface name.</param>
        /// <returns>A property interactor.</returns>
        public IPropertyInteractor CreatePropertyInteractor(uint interactorId, string interfaceName)
        {
            return new PropertyInteractor(this, interactorId, interfaceName);
        }

        /// <summary>
        /// Creates a event interactor.
        /// </summary>
        /// <param name="caller">The caller.</param>
        /// <returns>An event interactor.</returns>
        public IEventInteractor CreateEventInteractor(InteractorBase caller)
        {
            return new EventInteractor(this, caller);
        }

        /// <summary>
        /// Creates a event interactor.
        /// </summary>
        /// <param name="interactorId">The interactor id.</param>
        /// <param name="interfaceName">The interface name.</param>
        /// <returns>An event interactor.</returns>
        public IEventInteractor CreateEventInteractor(uint interactorId, string interfaceName)
        {
            return new EventInteractor(this, interactorId, interfaceName);
        }
    }
}
