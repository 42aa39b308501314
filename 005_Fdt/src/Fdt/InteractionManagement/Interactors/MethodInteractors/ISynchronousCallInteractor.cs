/*
 * Declares the synchronous call surface used by typed interactors: each overload takes the wrapped
 * object's method as a delegate plus its arguments, so one implementation can log and check calls
 * with zero to five arguments.
 */
using System;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// One synchronous call on a wrapped object, logged, with interface arguments and results
    /// wrapped in interactors.
    /// </summary>
    internal interface ISynchronousCallInteractor
    {
        /// <summary>
        /// Overloads taking an Action run methods with no return value, and the implementation ends
        /// the log without a result.
        /// </summary>
        void MethodCall(Action method);

        void MethodCall<TArg1>(Action<TArg1> method, TArg1 arg1);

        void MethodCall<TArg1, TArg2>(Action<TArg1, TArg2> method, TArg1 arg1, TArg2 arg2);

        void MethodCall<TArg1, TArg2, TArg3>(Action<TArg1, TArg2, TArg3> method, TArg1 arg1, TArg2 arg2, TArg3 arg3);

        void MethodCall<TArg1, TArg2, TArg3, TArg4>(Action<TArg1, TArg2, TArg3, TArg4> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4);

        void MethodCall<TArg1, TArg2, TArg3, TArg4, TArg5>(Action<TArg1, TArg2, TArg3, TArg4, TArg5> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5);

        /// <summary>
        /// Overloads taking a Func return the method's result after it has passed the result check,
        /// cast back to TResult.
        /// </summary>
        TResult MethodCall<TResult>(Func<TResult> method);

        TResult MethodCall<TArg1, TResult>(Func<TArg1, TResult> method, TArg1 arg1);

        TResult MethodCall<TArg1, TArg2, TResult>(Func<TArg1, TArg2, TResult> method, TArg1 arg1, TArg2 arg2);

        TResult MethodCall<TArg1, TArg2, TArg3, TResult>(Func<TArg1, TArg2, TArg3, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3);

        TResult MethodCall<TArg1, TArg2, TArg3, TArg4, TResult>(Func<TArg1, TArg2, TArg3, TArg4, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4);

        TResult MethodCall<TArg1, TArg2, TArg3, TArg4, TArg5, TResult>(Func<TArg1, TArg2, TArg3, TArg4, TArg5, TResult> method, TArg1 arg1, TArg2 arg2, TArg3 arg3, TArg4 arg4, TArg5 arg5);

        /// <summary>
        /// This is the only shape with an out parameter; the out value is checked and logged
        /// together with the return value.
        /// </summary>
        TResult MethodCall<TArg1, TOut, TResult>(FuncOut<TArg1, TOut, TResult> method, TArg1 arg1, out TOut out1);
    }
}
