/*
 * Declares the shared services that every interactor reaches through its InfrastructureService
 * property. Through it an interactor gets logging, the invoke job handler and a fresh method
 * interactor for each property read, method call, asynchronous call or event it forwards. Because
 * the interface extends IInteractionIdGenerator, the same object also hands out interaction ids.
 */
namespace Fdt.InteractionManagement
{
    using Fdt.InteractionManagement.InvocationThreads;
    using Fdt.InteractionManagement.Logging;
    using Fdt.InteractionManagement.Interactors;
    using Fdt.InteractionManagement.Interactors.MethodInteractors;

    /// <summary>
    /// What the interactors of one loaded object share: logging, interactor ids, the invocation
    /// thread, and the factories of the method interactors.
    /// </summary>
    internal interface IInfrastructureService : IInteractionIdGenerator
    {
        ILoggingService Log { get; }

        IInvokeJobHandler InvokeJobHandler { get; }

        /// <summary>
        /// The id is nullable, so code reading it has to handle the case where it holds no value.
        /// </summary>
        int? UserInterfaceThreadId { get; }

        IAsyncCallInteractor CreateAsyncCallInteractor(InteractorBase caller, ProgressCallback progress, System.AsyncCallback callback, object asyncState);

        /// <summary>
        /// The generic overload is picked when the progress callback is a
        /// ProgressCallback&lt;T&gt;, and T is inferred from that callback's type.
        /// </summary>
        IAsyncCallInteractor CreateAsyncCallInteractor<T>(InteractorBase caller, ProgressCallback<T> progress, System.AsyncCallback callback, object asyncState) where T : class;

        ISynchronousCallInteractor CreateSynchronousCallInteractor(InteractorBase caller);

        /// <summary>
        /// These overloads take an interactor id and an interface name directly instead of an
        /// InteractorBase caller, so they work where no caller object is at hand.
        /// </summary>
        ISynchronousCallInteractor CreateSynchronousCallInteractor(uint interactorId, string interfaceName);

        IPropertyInteractor CreatePropertyInteractor(InteractorBase caller);

        IPropertyInteractor CreatePropertyInteractor(uint interactorId, string interfaceName);

        IEventInteractor CreateEventInteractor(InteractorBase caller);

        IEventInteractor CreateEventInteractor(uint interactorId, string interfaceName);
    }
}
