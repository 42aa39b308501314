using System;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Proxy for function invocation that stores the exception that occured while function
    /// execution and recycles it during GetReturnValue();
    /// </summary>
    public abstract class FunctionInvokerBase
    {
        /// <summary>
        /// The exception stored by ExecuteFunction; GetReturnValue rethrows it to the caller.
        /// </summary>
        private Exception m_exception;


        /// <summary>
        /// Delegate function that should be executed.
        /// </summary>
        public abstract void ExecuteFunction();

        /// <summary>
        /// Gets the exception that occured during ExecuteFunction().
        /// </summary>
        protected Exception Exception
        {
            get { return m_exception; }
            set { m_exception = value; }
        }

        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <typeparam name="T">Return type of function.</typeparam>
        /// <returns>Return value of the function.</returns>
        public T GetReturnValue<T>()
        {
            // A null result maps to default(T); a value of another type makes the cast throw.
            object val = GetReturnValue();

            if (val == null)
            {
                return default(T);
            }

            return (T)val;
        }

        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <returns>Return value of the function.</returns>
        protected abstract object GetReturnValue();
    }

    /// <summary>
    /// Proxy for function invocation that stores the exception that occured while function
    /// execution and recycles it during GetReturnValue();
    /// </summary>
    /// <typeparam name="TReturnValue">Return type of invoked function</typeparam>
    public class FunctionInvoker<TReturnValue> : FunctionInvokerBase
    {
        private Func<TReturnValue> function;
        private TReturnValue returnValue;

        /// <summary>
        /// Initializes a new instance of the <see cref="FunctionInvoker&lt;TReturnValue&gt;"/> class.
        /// </summary>
        /// <param name="func">Function delegate.</param>
        public FunctionInvoker(Func<TReturnValue> func)
        {
            function = func;
        }

        /// <summary>
        /// Delegate function that should be executed.
        /// </summary>
        public override void ExecuteFunction()
        {
            try
            {
                // Any exception is caught and kept, so ExecuteFunction itself never throws;
                // callers must read GetReturnValue to see failures.
                returnValue = function.Invoke();
            }
            catch (Exception e)
            {
                Exception = e;
            }
            // The delegate is released after one run, so a second ExecuteFunction throws
            // NullReferenceException, which is then caught and stored.
            function = null;
        }

        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <returns>Return value of the function.</returns>
        protected override object GetReturnValue()
        {
            if (Exception != null)
            {
                // Rethrowing the stored object with throw replaces its original stack trace with
                // this site.
                throw Exception;
            }

            return returnValue;
        }
    }

    /// <summary>
    /// Proxy for function invocation that stores the exception that occured while function
    /// execution and recycles it during GetReturnValue();
    /// </summary>
    /// <typeparam name="TReturnValue">Return type of invoked function</typeparam>
    /// <typeparam name="T1">First parameter type of the invoked function.</typeparam>
    public class FunctionInvoker<TReturnValue, T1> : FunctionInvokerBase
    {
        private readonly T1 parameter;
        private Func<T1, TReturnValue> function;
        private TReturnValue returnValue;


        /// <summary>
        /// Initializes a new instance of the <see cref="FunctionInvoker&lt;TReturnValue, T1&gt;"/> class.
        /// </summary>
        /// <param name="func">Function delegate.</param>
        /// <param name="parameter">First function parameter.</param>
        public FunctionInvoker(Func<T1, TReturnValue> func, T1 parameter)
        {
            function = func;
            this.parameter = parameter;
        }

        /// <summary>
        /// Delegate function that should be executed.
        /// </summary>
        public override void ExecuteFunction()
        {
            try
            {
                // Same capture-and-release pattern as the parameterless invoker, passing the
                // stored argument.
                returnValue = function.Invoke(parameter);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            function = null;
        }

        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <returns>Return value of the function.</returns>
        protected override object GetReturnValue()
        {
            if (Exception != null)
            {
                throw Exception;
            }

            return returnValue;
        }
    }

    /// <summary>
    /// Proxy for function invocation that stores the exception that occured while function
    /// execution and recycles it during GetReturnValue();
    /// </summary>
    /// <typeparam name="TReturnValue">Return type of invoked function</typeparam>
    /// <typeparam name="T1">First parameter type of the invoked function.</typeparam>
    /// <typeparam name="T2">Second parameter type of the invoked function.</typeparam>
    public class FunctionInvoker<TReturnValue, T1, T2> : FunctionInvokerBase
    {
        private readonly T1 parameter1;
        private readonly T2 parameter2;
        private Func<T1, T2, TReturnValue> function;
        private TReturnValue returnValue;

        /// <summary>
        /// Initializes a new instance of the <see cref="FunctionInvoker&lt;TReturnValue, T1, T2&gt;"/> class.
        /// </summary>
        /// <param name="func">Function delegate.</param>
        /// <param name="parameter1">First function parameter.</param>
        /// <param name="parameter2">Second function parameter.</param>
        public FunctionInvoker(Func<T1, T2, TReturnValue> func, T1 parameter1, T2 parameter2)
        {
            function = func;
            this.parameter1 = parameter1;
            this.parameter2 = parameter2;
        }

        /// <summary>
        /// Delegate function that should be executed.
        /// </summary>
        public override void ExecuteFunction()
        {
            try
            {
                // Both arguments were captured at construction and are passed in that order.
                returnValue = function.Invoke(parameter1, parameter2);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            function = null;
        }


        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <returns>Return value of the function.</returns>
        protected override object GetReturnValue()
        {
            if (Exception != null)
            {
                throw Exception;
            }

            return returnValue;
        }
    }

    /// <summary>
    /// Proxy for function invocation that stores the exception that occured while function
    /// execution and recycles it during GetReturnValue();
    /// </summary>
    /// <typeparam name="TReturnValue">Return type of invoked function</typeparam>
    /// <typeparam name="T1">First parameter type of the invoked function.</typeparam>
    /// <typeparam name="T2">Second parameter type of the invoked function.</typeparam>
    /// <typeparam name="T3">Third parameter type of the invoked function.</typeparam>
    public class FunctionInvoker<TReturnValue, T1, T2, T3> : FunctionInvokerBase
    {
        private readonly T1 parameter1;
        private readonly T2 parameter2;
        private readonly T3 parameter3;
        private Func<T1, T2, T3, TReturnValue> function;
        private TReturnValue returnValue;


        /// <summary>
        /// Initializes a new instance of the <see cref="FunctionInvoker&lt;TReturnValue, T1, T2, T3&gt;"/> class.
        /// </summary>
        /// <param name="func">Function delegate.</param>
        /// <param name="parameter1">First function parameter.</param>
        /// <param name="parameter2">Second function parameter.</param>
        /// <param name="parameter3">Third function parameter.</param>
        public FunctionInvoker(Func<T1, T2, T3, TReturnValue> func, T1 parameter1, T2 parameter2,
                                       T3 parameter3)
        {
            function = func;
            this.parameter1 = parameter1;
            this.parameter2 = parameter2;
            this.parameter3 = parameter3;
        }



        /// <summary>
        /// Delegate function that should be executed.
        /// </summary>
        public override void ExecuteFunction()
        {
            try
            {
                // The three arguments captured at construction are passed in order; the exception
                // is stored as in the other invokers.
                returnValue = function.Invoke(parameter1, parameter2, parameter3);
            }
            catch (Exception e)
            {
                Exception = e;
            }
            function = null;
        }


        /// <summary>
        /// Gets the return value and the exception that occured.
        /// </summary>
        /// <returns>Return value of the function.</returns>
        protected override object GetReturnValue()
        {
            if (Exception != null)
            {
                throw Exception;
            }

            return returnValue;
        }
    }
}
