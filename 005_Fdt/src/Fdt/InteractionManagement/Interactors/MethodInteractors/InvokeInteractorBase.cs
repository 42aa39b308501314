using System;
using System.Collections.Generic;
using Fdt.Dtm;
using Fdt.InteractionManagement.Logging.Loggers;
using Fdt.InteractionManagement.Interactors;


namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    // ReSharper disable MemberCanBePrivate.Global
    // ReSharper disable MemberCanBeProtected.Global
    internal class InvokeInteractorBase
    {
        #region Constructors and Destructor

        /// <summary>
        /// The caller's interface name and interactor id are taken over, so results wrapped by this
        /// call are logged under the same interactor as the call itself.
        /// </summary>
        protected InvokeInteractorBase(IInfrastructureService infrastructureService, InteractorBase caller)
        {
            _infrastructureService = infrastructureService;
            _caller = caller;
            InterfaceName = caller.InterfaceName;
            InteractorId = _caller.InteractorId;
        }

        /// <summary>
        /// Used when no owning interactor exists; arguments and results are then wrapped through
        /// InteractorFactory instead of a caller's Wrap.
        /// </summary>
        protected InvokeInteractorBase(
           IInfrastructureService infrastructureService, uint interactorId, string interfaceName)
        {
            _infrastructureService = infrastructureService;
            _caller = null;
            InterfaceName = interfaceName;
            InteractorId = interactorId;
        }

        #endregion Constructors and Destructor

        #region Public Properties

        public string InterfaceName { get; private set; }

        public uint InteractorId { get; private set; }

        #endregion Public Properties

        #region Protected Methods

        /// <summary>
        /// Each call gets its own logger for this invoker, so the logger carries this instance's
        /// interface name and interactor id.
        /// </summary>
        protected IMethodLogger GetMethodLogger()
        {
            return _infrastructureService.Log.GetMethodLogger(this);
        }

        /// <summary>
        /// Get a logger for a property call.
        /// </summary>
        /// <returns></returns>
        protected IPropertyLogger GetPropertyLogger()
        {
            return _infrastructureService.Log.GetPropertyLogger(this);
        }

        /// <summary>
        /// Get a logger for an event call.
        /// </summary>
        /// <returns></returns>
        protected IEventLogger GetEventLogger()
        {
            return _infrastructureService.Log.GetEventLogger(this);
        }

        /// <summary>
        /// Get a logger for asynchronous method call.
        /// </summary>
        /// <returns></returns>
        protected IAsyncMethodLogger GetAsyncMethodLogger()
        {
            return _infrastructureService.Log.GetAsyncMethodLogger(this);
        }

        /// <summary>
        /// Checks whether the given argument has to be wrapped in an interactor object and wraps 
        /// it if necessary.
        /// </summary>
        /// <typeparam name="TArg">The arguments type.</typeparam>
        /// <param name="arg">The arguments value.</param>
        /// <returns>The given argument wrapped in an interactor if required.</returns>
        protected TArg CheckArgument<TArg>(TArg arg)
        {
            if (!NeedInteractor(arg))
            {
                return arg;
            }

            // With no caller, _caller is passed as null to the factory, so the new interactor has
            // no owning interactor.
            if (_caller == null)
            {
                object createInteractor = InteractorFactory.CreateInteractor(arg, typeof(TArg), 
                    _infrastructureService, _caller);
                return (TArg)createInteractor;
            }

            // The cast back to TArg relies on Wrap returning an object that still implements TArg;
            // otherwise an InvalidCastException is thrown here.
            var wrap = _caller.Wrap(arg, typeof(TArg), _infrastructureService);
            return (TArg)wrap;
        }

        /// <summary>
        ///     Checks whether the given result has to be wrapped in an interactor object and wraps 
        /// it if necessary.
        /// </summary>
        /// <typeparam name="TResult">Result type.</typeparam>
        /// <param name="result">Result value.</param>
        /// <returns>The given result wrapped in an interactor if required.</returns>
        protected TResult CheckResult<TResult>(TResult result)
        {
            if (!NeedInteractor(result))
            {
                return result;
            }

            if (_caller == null)
            {
                object createInteractor = InteractorFactory.CreateInteractor(result, typeof(TResult), _infrastructureService, _caller);
                result = (TResult)createInteractor;
            }
            else
            {
                result = (TResult)(_caller.Wrap(result, typeof(TResult), _infrastructureService));
            }

            return result;
        }

        #endregion Protected Methods



        #region Private methods

        /// <summary>
        /// The static type T decides, not the runtime type: a value passed as object or as a class
        /// type is never wrapped even if it implements an interface.
        /// </summary>
        private static bool NeedInteractor<T>(T value)
        {
            Type type = typeof(T);

            if (!type.IsInterface || (value == null))
            {
                return false;
            }

            // Enumerators and IEnumerable<T> are left unwrapped, so enumeration goes straight to
            // the wrapped object.
            if (type == typeof(System.Collections.IEnumerator))
            {
                return false;
            }
            // ReSharper disable once InvertIf
            if (type.IsGenericType)
            {
                Type gdef = type.GetGenericTypeDefinition();
                if (gdef == typeof(IEnumerable<>))
                {
                    return false;
                }

                if (gdef == typeof(IEnumerator<>))
                {
                    return false;
                }
            }
            return true;
        }

        #endregion Private methods

        #region Fields

        private readonly IInfrastructureService _infrastructureService;
        private readonly InteractorBase _caller;
        #endregion Fields

    }
    // ReSharper restore MemberCanBeProtected.Global
    // ReSharper restore MemberCanBePrivate.Global
}
