/*
 * Runs methods of a wrapped object synchronously and records each call. Every typed MethodCall
 * overload packs its delegate and arguments into a parameterless lambda and hands it to the
 * private Call, which owns the logging sequence: begin with name and arguments, run, then end or
 * exception. The out-parameter overload cannot go through a lambda, because an out parameter can't
 * be captured, so it repeats that sequence inline. A logger is fetched for each call, and a null
 * logger turns logging off for that call only.
 */
using System;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Calls a method of a wrapped object on the calling thread. The call, its arguments and its
    /// result are logged; interface arguments and results are wrapped in interactors.
    /// </summary>
    internal class SynchronousCallInteractor : InvokeInteractorBase, ISynchronousCallInteractor
    {
        public SynchronousCallInteractor(IInfrastructureService infrastructureService, InteractorBase caller)
            : base(infrastructureService, caller)
        {
        }

        public SynchronousCallInteractor(IInfrastructureService infrastructureService, uint interactorId, string interfaceName)
            : base(infrastructureService, interactorId, interfaceName)
        {
        }

        /// <summary>
        /// method.Method.Name is the name of the method the delegate points at, so a method group
        /// such as WrappedObject.InvokeStandardAction is logged under that method's name.
        /// </summary>
        public void MethodCall(Action method)
        {
            // Void methods return null from the lambda and pass hasResult as false, so Call ends
            // the log without a value; with no arguments the params array is empty.
            Call(method.Method.Name, () => { method(); return null; }, false);
        }

        public void MethodCall<TArg1>(Action<TArg1> method, TArg1 arg1)
        {
            // The raw arguments are passed for logging, while CheckArgument runs inside the
            // lambda, so a failing check happens inside Call's try and is reported to the logger.
            Call(method.Method.Name, () => { method(CheckArgument(arg1)); return null; }, false, arg1);
        }

        public void MethodCall<TArg1, TArg2>(Action<TArg1, TArg2> method, TArg1 arg1, TArg2 arg2)
        {
            Call(method.Method.Name, () => { method(CheckArgument(arg1), CheckArgument(arg2)); return null; }, false, arg1, arg2);
        }

        public void MethodCall<TArg1, TArg2, TArg3>(Action<TArg1, TArg2, TArg3> method, TArg1 arg1, TArg2 arg2, TArg3 arg3)
        {
            Call(method.Method.Name, () => { method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3)); return null; }, false, arg1, arg2, arg3);
        }

        public void MethodCall<TArg1, TArg2, TArg3, TArg4>(Action<TArg1, TArg2, TArg3, TArg4> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4)
        {
            Call(method.Method.Name, () => { method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4)); return null; }, false, arg1, arg2, arg3, arg4);
        }

        public void MethodCall<TArg1, TArg2, TArg3, TArg4, TArg5>(Action<TArg1, TArg2, TArg3, TArg4, TArg5> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5)
        {
            Call(method.Method.Name, () => { method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4), CheckArgument(arg5)); return null; }, false, arg1, arg2, arg3, arg4, arg5);
        }

        public TResult MethodCall<TResult>(Func<TResult> method)
        {
            // Call returns object, so the result is cast back; a value-type result is boxed on the
            // way through Call and unboxed here.
            return (TResult)Call(method.Method.Name, () => CheckResult(method()), true);
        }

        public TResult MethodCall<TArg1, TResult>(Func<TArg1, TResult> method, TArg1 arg1)
        {
            // Arguments are checked before the method runs and the result after it returns, all
            // inside the lambda.
            return (TResult)Call(method.Method.Name, () => CheckResult(method(CheckArgument(arg1))), true, arg1);
        }

        public TResult MethodCall<TArg1, TArg2, TResult>(Func<TArg1, TArg2, TResult> method, TArg1 arg1, TArg2 arg2)
        {
            return (TResult)Call(method.Method.Name, () => CheckResult(method(CheckArgument(arg1), CheckArgument(arg2))), true, arg1, arg2);
        }

        public TResult MethodCall<TArg1, TArg2, TArg3, TResult>(Func<TArg1, TArg2, TArg3, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3)
        {
            return (TResult)Call(method.Method.Name, () => CheckResult(method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3))), true, arg1, arg2, arg3);
        }

        public TResult MethodCall<TArg1, TArg2, TArg3, TArg4, TResult>(Func<TArg1, TArg2, TArg3, TArg4, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4)
        {
            return (TResult)Call(method.Method.Name, () => CheckResult(method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4))), true, arg1, arg2, arg3, arg4);
        }

        public TResult MethodCall<TArg1, TArg2, TArg3, TArg4, TArg5, TResult>(Func<TArg1, TArg2, TArg3, TArg4, TArg5, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5)
        {
            return (TResult)Call(method.Method.Name, () => CheckResult(method(CheckArgument(arg1), CheckArgument(arg2), CheckArgument(arg3), CheckArgument(arg4), CheckArgument(arg5))), true, arg1, arg2, arg3, arg4, arg5);
        }

        /// <summary>
        /// Calls a method with an out parameter; the out value is logged with the return value and
        /// wrapped like a result.
        /// </summary>
        public TResult MethodCall<TArg1, TOut, TResult>(FuncOut<TArg1, TOut, TResult> method, TArg1 arg1, out TOut out1)
        {
            IMethodLogger logger = GetMethodLogger();
            if (logger != null)
            {
                // Only the in argument is logged at the start, because the out value is not known
                // until the method returns.
                logger.BeginMethod(method.Method.Name, arg1);
            }

            TResult result;
            try
            {
                result = method(CheckArgument(arg1), out out1);
                // The out value is checked inside the try, so a failing check on it is reported
                // like an exception from the method.
                out1 = CheckResult(out1);
            }
            catch (Exception exception)
            {
                if (logger != null)
                {
                    logger.ReportException(exception);
                }
                throw;
            }

            result = CheckResult(result);
            if (logger != null)
            {
                logger.EndMethod(result, out1);
            }

            return result;
        }

        /// <summary>
        /// Logs the begin with the arguments, runs the call and logs its end or its exception; the
        /// exception is thrown on to the caller.
        /// </summary>
        private object Call(string methodName, Func<object> call, bool hasResult, params object[] arguments)
        {
            IMethodLogger logger = GetMethodLogger();
            if (logger != null)
            {
                // Arguments arrive already boxed in the params array, in the order of the wrapped
                // method's parameters.
                logger.BeginMethod(methodName, arguments);
            }

            object result;
            try
            {
                result = call();
            }
            catch (Exception exception)
            {
                if (logger != null)
                {
                    logger.ReportException(exception);
                }
                // throw; rethrows the same exception object with its stack trace, so the caller
                // sees exactly what the wrapped method threw.
                throw;
            }

            if (logger != null)
            {
                // hasResult separates a void call from a call that returned null, since both leave
                // result as null.
                if (hasResult)
                {
                    logger.EndMethod(result);
                }
                else
                {
                    logger.EndMethod();
                }
            }

            return result;
        }
    }
}
