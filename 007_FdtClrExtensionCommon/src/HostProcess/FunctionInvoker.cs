/*
 * Four generic invokers bind a function to zero to three arguments, so it can be run later through
 * the parameterless ExecuteFunction of FunctionInvokerBase. Each run stores the function's return
 * value, or the exception it threw, in the base class, where GetReturnValue returns it or rethrows
 * it. After the run the function reference is cleared. A second ExecuteFunction therefore stores
 * the NullReferenceException from invoking null in place of the earlier result.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// Binds a function without arguments.
    /// </summary>
    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class FunctionInvoker<TReturnValue> : FunctionInvokerBase
    {
        /// <summary>
        /// Not readonly, so ExecuteFunction can drop the delegate once it has run.
        /// </summary>
        private Func<TReturnValue> _function;

        public FunctionInvoker(Func<TReturnValue> function)
        {
            _function = function;
        }

        /// <summary>
        /// Catches every exception so none escapes on the executing thread; the caller receives it
        /// from GetReturnValue instead.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteFunction()
        {
            try
            {
                // The result is kept as an object, and GetReturnValue casts it back, so the type
                // argument given there must match TReturnValue or the cast throws.
                ReturnValue = _function.Invoke();
            }
            catch (Exception e)
            {
                Exception = e;
            }
            // Runs after success and failure alike, releasing the delegate and whatever it
            // captures. The bound arguments stay referenced, as their fields are readonly.
            _function = null;
        }
    }

    /// <summary>
    /// The same pattern with one argument, bound at construction and passed in when ExecuteFunction
    /// runs.
    /// </summary>
    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class FunctionInvoker<TReturnValue, T1> : FunctionInvokerBase
    {
        private readonly T1 _parameter1;
        private Func<T1, TReturnValue> _function;

        public FunctionInvoker(Func<T1, TReturnValue> function, T1 parameter1)
        {
            _function = function;
            _parameter1 = parameter1;
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteFunction()
        {
            try
            {
                ReturnValue = _function.Invoke(_parameter1);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            _function = null;
        }
    }

    /// <summary>
    /// The same pattern with two arguments, passed in the order they were bound.
    /// </summary>
    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class FunctionInvoker<TReturnValue, T1, T2> : FunctionInvokerBase
    {
        private readonly T1 _parameter1;
        private readonly T2 _parameter2;
        private Func<T1, T2, TReturnValue> _function;

        public FunctionInvoker(Func<T1, T2, TReturnValue> function, T1 parameter1, T2 parameter2)
        {
            _function = function;
            _parameter1 = parameter1;
            _parameter2 = parameter2;
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteFunction()
        {
            try
            {
                ReturnValue = _function.Invoke(_parameter1, _parameter2);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            _function = null;
        }
    }

    /// <summary>
    /// The same pattern with three arguments, passed in the order they were bound.
    /// </summary>
    [SuppressMessage("Microsoft.StyleCop.CSharp.MaintainabilityRules", "SA1402:FileMayOnlyContainASingleClass", Justification = "Reviewed. Suppression is OK here.")]
    internal class FunctionInvoker<TReturnValue, T1, T2, T3> : FunctionInvokerBase
    {
        private readonly T1 _parameter1;
        private readonly T2 _parameter2;
        private readonly T3 _parameter3;
        private Func<T1, T2, T3, TReturnValue> _function;

        public FunctionInvoker(Func<T1, T2, T3, TReturnValue> function, T1 parameter1, T2 parameter2, T3 parameter3)
        {
            _function = function;
            _parameter1 = parameter1;
            _parameter2 = parameter2;
            _parameter3 = parameter3;
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        public override void ExecuteFunction()
        {
            try
            {
                ReturnValue = _function.Invoke(_parameter1, _parameter2, _parameter3);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            _function = null;
        }
    }
}
