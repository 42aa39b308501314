/*
 * Runs delegates on the thread that owns a hidden message-only window. Each Post or Send stores an
 * invoker in a dictionary under a fresh integer key and sends that key as the wParam of a custom
 * message; WndProc looks the invoker up, runs it and then removes it. Post returns at once through
 * PostMessage, while Send waits in SendMessage until the handler has run and then returns the
 * invoker's value or calls RethrowException. Init must create the window before any Post or Send,
 * and the thread that calls Init is the one that later runs the work.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;

namespace Fdt.ClrExtension.Common.HostProcess
{
    class Win32SynchronizationContext : NativeWindow, ISynchronizationContext
    {
        /// <summary>
        /// Both codes are offsets from WM_USER, which this window uses for its own messages.
        /// Actions and functions use separate codes so that each can be looked up in its own
        /// dictionary.
        /// </summary>
        const uint UM_EXECUTEACTION = Messages.Constants.WM_USER + 1;
        const uint UM_EXECUTEFUNCTION = Messages.Constants.WM_USER + 2;

        public Win32SynchronizationContext()
        {
            _actions = new Dictionary<IntPtr, ActionInvokerBase>();
            _functions = new Dictionary<IntPtr, FunctionInvokerBase>();
        }

        public void Init()
        {
            CreateWindow();
        }

        public void Post(Action action)
        {
            // Interlocked keeps keys unique across threads. The first key is 1, because the
            // counter is incremented before it is used.
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            // The lock is needed because other threads add entries while the window thread looks
            // entries up and removes them.
            lock (_actions) _actions.Add(actionKey, new ActionInvoker(action));

            NativeMethods.PostMessage(Handle, UM_EXECUTEACTION, actionKey, IntPtr.Zero);
        }

        public void Post<T1>(Action<T1> action, T1 parameter)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            lock (_actions) _actions.Add(actionKey, new ActionInvoker<T1>(action, parameter));

            NativeMethods.PostMessage(Handle, UM_EXECUTEACTION, actionKey, IntPtr.Zero);
        }

        public void Send(Action action)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));

            var actionInvoker = new ActionInvoker(action);
            lock (_actions) _actions.Add(actionKey, actionInvoker);
            // SendMessage returns only after WndProc has handled the message, so the invoker has
            // finished by the next line. When called on the window's own thread, SendMessage calls
            // the window procedure directly.
            NativeMethods.SendMessage(Handle, UM_EXECUTEACTION, actionKey, IntPtr.Zero);

            // Any failure the invoker recorded on the window thread is raised here, on the
            // caller's thread.
            actionInvoker.RethrowException();
        }

        public TReturnValue Send<TReturnValue>(Func<TReturnValue> function)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            var functionInvoker = new FunctionInvoker<TReturnValue>(function);

            lock (_functions) _functions.Add(actionKey, functionInvoker);
            NativeMethods.SendMessage(Handle, UM_EXECUTEFUNCTION, actionKey, IntPtr.Zero);

            // The value is read only after SendMessage has returned, that is, after
            // ExecuteFunction has run on the window thread.
            return functionInvoker.GetReturnValue<TReturnValue>();
        }

        public TReturnValue Send<T1, TReturnValue>(Func<T1, TReturnValue> function, T1 parameter1)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            var functionInvoker = new FunctionInvoker<TReturnValue, T1>(function, parameter1);

            lock (_functions) _functions.Add(actionKey, functionInvoker);
            NativeMethods.SendMessage(Handle, UM_EXECUTEFUNCTION, actionKey, IntPtr.Zero);

            return functionInvoker.GetReturnValue<TReturnValue>();
        }

        public TReturnValue Send<T1, T2, TReturnValue>(Func<T1, T2, TReturnValue> function, T1 parameter1, T2 parameter2)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            var functionInvoker = new FunctionInvoker<TReturnValue, T1, T2>(function, parameter1, parameter2);

            lock (_functions) _functions.Add(actionKey, functionInvoker);
            NativeMethods.SendMessage(Handle, UM_EXECUTEFUNCTION, actionKey, IntPtr.Zero);

            return functionInvoker.GetReturnValue<TReturnValue>();
        }

        public TReturnValue Send<T1, T2, T3, TReturnValue>(Func<T1, T2, T3, TReturnValue> function, T1 parameter1, T2 parameter2, T3 parameter3)
        {
            var actionKey = new IntPtr(Interlocked.Increment(ref _lastKey));
            var functionInvoker = new FunctionInvoker<TReturnValue, T1, T2, T3>(function, parameter1, parameter2, parameter3);

            lock (_functions) _functions.Add(actionKey, functionInvoker);
            NativeMethods.SendMessage(Handle, UM_EXECUTEFUNCTION, actionKey, IntPtr.Zero);

            return functionInvoker.GetReturnValue<TReturnValue>();
        }
        

        protected override void WndProc(ref Message m)
        {
            bool handled = false;

            if (m.Msg == UM_EXECUTEACTION)
            {
                ActionInvokerBase actionInvoker;
                // The lookup happens under the lock, but the invoker runs outside it, so other
                // threads can keep posting while it executes.
                lock (_actions) actionInvoker = _actions[m.WParam];
                actionInvoker.ExecuteAction();
                // The entry is removed only after it has run, so its key stays taken until the
                // work is done.
                lock (_actions) _actions.Remove(m.WParam);
                handled = true;
            }

            if (m.Msg == UM_EXECUTEFUNCTION)
            {
                FunctionInvokerBase functionInvoker;
                lock (_functions) functionInvoker = _functions[m.WParam];
                functionInvoker.ExecuteFunction();
                lock (_functions) _functions.Remove(m.WParam);
                handled = true;
            }

            // Any other message gets the default NativeWindow handling.
            if (!handled)
            {
                base.WndProc(ref m);
            }
        }

        private void CreateWindow()
        {
            // Message-only window (HWND_MESSAGE)
            var cp = new CreateParams
            {
                Parent = new IntPtr(-3)
            };
            // A message-only window is never shown and gets no broadcast messages, so it carries
            // only the messages posted or sent here.
            CreateHandle(cp);
        }

        private readonly Dictionary<IntPtr, ActionInvokerBase> _actions;
        private readonly Dictionary<IntPtr, FunctionInvokerBase> _functions;
        private int _lastKey;
    }
}
