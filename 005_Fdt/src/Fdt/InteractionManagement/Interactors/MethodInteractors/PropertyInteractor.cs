/*
 * Runs one property read or write of a wrapped object synchronously on the caller's thread, with
 * logging around it. The logger is fetched first and gets a begin entry; after the access it gets
 * either an end entry or the exception, which is then rethrown unchanged. The getter's result and
 * the setter's value go through the base class checks inside the try, so a failing check is logged
 * like a failing accessor.
 */
using System;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Reads or writes a property of a wrapped object on the calling thread, logged; interface
    /// values are wrapped in interactors.
    /// </summary>
    internal class PropertyInteractor : InvokeInteractorBase, IPropertyInteractor
    {
        public PropertyInteractor(IInfrastructureService infrastructureService, InteractorBase caller)
            : base(infrastructureService, caller)
        {
        }

        public PropertyInteractor(IInfrastructureService infrastructureService, uint interactorId, string interfaceName)
            : base(infrastructureService, interactorId, interfaceName)
        {
        }

        public T PropertyGet<T>(string propertyName, Func<T> getter)
        {
            // A null logger means nothing is logged, but the accessor still runs.
            IPropertyLogger logger = GetPropertyLogger();
            if (logger != null)
            {
                logger.BeginGet(propertyName);
            }

            T value;
            try
            {
                value = CheckResult(getter());
            }
            catch (Exception exception)
            {
                if (logger != null)
                {
                    logger.ReportException(exception);
                }
                // throw; keeps the original stack trace for the caller.
                throw;
            }

            if (logger != null)
            {
                logger.EndGet(value);
            }

            return value;
        }

        public void PropertySet<T>(string propertyName, Action<T> setter, T value)
        {
            IPropertyLogger logger = GetPropertyLogger();
            if (logger != null)
            {
                // The value logged here is the one passed in, before CheckArgument runs.
                logger.BeginSet(propertyName, value);
            }

            try
            {
                setter(CheckArgument(value));
            }
            catch (Exception exception)
            {
                if (logger != null)
                {
                    logger.ReportException(exception);
                }
                throw;
            }

            if (logger != null)
            {
                logger.EndSet();
            }
        }
    }
}
