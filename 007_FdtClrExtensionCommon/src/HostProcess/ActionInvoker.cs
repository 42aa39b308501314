/*
 * Wraps a delegate, with no argument or with one argument given at construction, so it can be run
 * later through ExecuteAction. Any exception the delegate throws is caught and stored in the base
 * class's Exception property instead of escaping. The caller then uses RethrowException to raise
 * that exception on its own side.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace Fdt.ClrExtension.Common.HostProcess
{
    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class ActionInvoker : ActionInvokerBase
    {
        private Action _action;

        public ActionInvoker(Action action)
        {
            _action = action;
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteAction()
        {
            try
            {
                _action.Invoke();
            }
            catch(Exception e)
            {
                Exception = e;
            }
            // After its single run the invoker no longer holds the delegate or anything the
            // delegate captures.
            _action = null;
        }

    }

    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class ActionInvoker<T1> : ActionInvokerBase
    {
        private readonly T1 _parameter1;
        private Action<T1> _action;

        public ActionInvoker(Action<T1> action, T1 parameter1)
        {
            _action = action;
            _parameter1 = parameter1;
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteAction()
        {
            try
            {
                // The argument stored at construction is passed; a failure is kept for
                // RethrowException rather than thrown here.
                _action.Invoke(_parameter1);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            _action = null;

        }
    }
}
