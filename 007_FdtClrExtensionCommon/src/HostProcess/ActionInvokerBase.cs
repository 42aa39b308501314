/*
 * Base for deferred actions: subclasses record a failure in Exception, and RethrowException throws
 * it later only when one was recorded.
 */
using System;

namespace Fdt.ClrExtension.Common.HostProcess
{
    internal abstract class ActionInvokerBase
    {
        protected Exception Exception { get; set; }

        public abstract void ExecuteAction();

        public void RethrowException()
        {
            if (Exception != null)
                throw Exception;
        }
    }
}
