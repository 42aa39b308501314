using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using MelmeNix.Runtime.Utilities.Native;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// An event that behaves either like AutoResetEvent or like Win32 event based on the parameters
    /// of the constructor.
    /// </summary>
    public class DynamicWaitEvent : IDisposable
    {
        /// <summary>
        /// Fixed at construction and chooses the backend for the instance's whole lifetime.
        /// </summary>
        private readonly bool _withMessageLoop;
        private WaitEventBase _impl;
        private readonly object _sync = new object();

        /// <summary>
        /// Initializes a new instance of the <see cref="DynamicWaitEvent"/> class.
        /// </summary>
        /// <param name="withMessageLoop">if set to <c>true</c> the underlying event is 
        /// a Win32 event with a message loop handling behavior; otherwise it's an
        /// AutoResetEvent.</param>
        /// <param name="initialState">The initial state for the underlying event.</param>
        public DynamicWaitEvent(bool withMessageLoop, bool initialState = false)
        {
            _withMessageLoop = withMessageLoop;

            // (The message loop waits through user32/kernel32, which exist on Windows only)
            if (_withMessageLoop && Environment.OSVersion.Platform == PlatformID.Win32NT)
                _impl = new Win32Event(initialState);
            else
                _impl = new WaitHandleEvent(initialState);
        }


        /// <summary>
        /// Gets a value indicating whether this instance has message loop.
        /// </summary>
        public bool HasMessageLoop
        {
            get { return _withMessageLoop; }
        }

        /// <summary>
        /// Invokes the function with message loop.
        /// </summary>
        /// <typeparam name="T">Return type.</typeparam>
        /// <param name="func">function delegate.</param>
        /// <param name="timeout">Timeout in milliseconds (-1 for no timeout).</param>
        /// <param name="operation">Name of the operation used in the timeout message.</param>
        /// <returns>Return value of the delegate.</returns>
        /// <exception cref="TimeoutException">Operation timed out, function execution was not
        /// completed and the return value is undefined.</exception>
        public static T InvokeWithMessageLoop<T>(Func<T> func, int timeout = Timeout.Infinite, string operation = null)
        {
            using (var waitHandle = new DynamicWaitEvent(true))
            {
                // Runs func asynchronously on a delegate thread pool thread while this thread
                // pumps messages, so a caller on a UI thread stays responsive.
                IAsyncResult asyncResult = func.BeginInvoke(a =>
                {
                    var dynamicWaitEvent = (DynamicWaitEvent)a.AsyncState;
                    dynamicWaitEvent.Set();
                },
                waitHandle);
                // The callback sets this event; on timeout the using block disposes the event, and
                // a late Set then does nothing.
                bool signalled = waitHandle.Wait(timeout);

                if (!signalled)
                    throw new TimeoutException(String.Format("Wait for function '{0}' timed out after {1} milliseconds", operation, timeout));

                // EndInvoke rethrows any exception func threw, on the calling thread.
                return func.EndInvoke(asyncResult);
            }
        }

        /// <summary>
        /// Block the current thread until the event is signaled.
        /// </summary>
        /// <param name="timeout">Timeout value in milliseconds or specify WaitHandle.Timeout.Infined if you don't want a timeout.</param>
        /// <returns>Returns <b>true</b> if the event signaled state.</returns>
        [WaitMarker]
        public bool Wait(int timeout)
        {
            return _impl.Wait(timeout);
        }

        /// <summary>
        /// Sets the event signaled state.
        /// </summary>
        public void Set()
        {
            lock (_sync)
            {
                if (_impl != null)
                    _impl.Set();
            }
        }

        /// <summary>
        /// Resets the event signaled state.
        /// </summary>
        public void Reset()
        {
            _impl.Reset();
        }

        /// <summary>
        /// Resets the actual measured timeout value.
        /// </summary>
        public void ResetTimeout()
        {
            _impl.ResetTimeout();
        }

        /// <summary>
        /// Determines whether DynamicWaitEvent was used within the current call stack.
        /// </summary>
        /// <returns>Returns <b>true</b> when the current call stack used a DynamicWaitEvent otherwise <b>false</b>.</returns>
        public static bool IsInCallStack()
        {
            // Skips its own frame; searching by reflection attribute makes this costly, so avoid
            // hot paths.
            StackFrame[] trace = new StackTrace(1, false).GetFrames();
            if (trace != null)
            {
                foreach (StackFrame t in trace)
                {
                    // Only methods that carry WaitMarker count, so a wait routed around Wait is
                    // not detected.
                    if (t.GetMethod().GetCustomAttributes(typeof(WaitMarkerAttribute), false).Any())
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Releases the underlying event.
        /// </summary>
        public void Dispose()
        {
            lock (_sync)
            {
                if (_impl != null)
                {
                    _impl.Dispose();
                    _impl = null;
                }
            }
        }

        #region Implementation

        /// <summary>
        /// Request MessageLoop (continuous dispatching) support
        /// </summary>
        [AttributeUsage(AttributeTargets.Method)]
        private sealed class WaitMarkerAttribute : Attribute
        {

        }
        public abstract class WaitEventBase : IDisposable
        {
            /// <summary>
            /// Set when a wait starts; CheckTimeout measures elapsed time from here.
            /// </summary>
            private DateTime _startTime;

            /// <summary>
            /// Blockiert bis zum Setzen des Events oder Ablauf des Timeouts.
            /// </summary>
            /// <param name="timeout">Time in milliseconds.</param>
            /// <returns>Does return true, if the wait function returns because the event is set to "signaled". Retruns false
            /// if wait function returns because of a timeout.</returns>
            public abstract bool Wait(int timeout);

            /// <summary>
            /// Setzt den Event-Zustand auf signaled.
            /// </summary>
            public abstract void Set();

            /// <summary>
            /// Setzt den Event-Zustand auf non-signaled.
            /// </summary>
            public abstract void Reset();

            protected WaitEventBase()
            {
                
            }
            protected DateTime StartTime
            {
                get { return _startTime; }
                set { _startTime = value; }
            }

            public void ResetTimeout()
            {
                StartTime = DateTime.UtcNow;
            }

            public void Dispose()
            {
                Dispose(true);
            }

            protected virtual void Dispose(bool disposing)
            { }

            protected void SetStartTime()
            {
                StartTime = DateTime.UtcNow;
            }

            /// <summary>
            /// Returns true once the timeout has elapsed; otherwise updates remainingTime. Example:
            /// timeout 1000 with 400 ms elapsed leaves 600. Infinite never times out.
            /// </summary>
            protected bool CheckTimeout(int timeout, ref int remainingTime)
            {
                if (timeout == Timeout.Infinite)
                    return false;

                var elapsed = (DateTime.UtcNow - StartTime);
                // Wall-clock UtcNow is used, so a system clock change shifts the measured time.
                if (elapsed.TotalMilliseconds >= timeout)
                    return true;

                remainingTime = timeout - (int)elapsed.TotalMilliseconds;

                return false;
            }
        }
        /// <summary>
        /// DynamicWaitEvent implementation of an AutoResetEvent.
        /// </summary>
        public class WaitHandleEvent : DynamicWaitEvent.WaitEventBase
        {
            private AutoResetEvent m_hEvent;

            public WaitHandleEvent(bool initialState)
            {
                m_hEvent = new AutoResetEvent(initialState);
            }

            public override bool Wait(int timeout)
            {
                SetStartTime();

                int remainingTimeout = timeout;
                do
                {
                    // A false result is rechecked against the total elapsed time before the loop
                    // gives up.
                    if (m_hEvent.WaitOne(remainingTimeout, false))
                        return true;
                } while (!CheckTimeout(timeout, ref remainingTimeout));

                return false;
            }

            /// <summary>
            /// Sets the event signaled state.
            /// </summary>
            public override void Set()
            {
                m_hEvent.Set();
            }

            /// <summary>
            /// Resets the event signaled state.
            /// </summary>
            public override void Reset()
            {
                m_hEvent.Reset();
            }


            protected override void Dispose(bool disposing)
            {
                if (disposing && m_hEvent != null)
                {
                    m_hEvent.Close();
                    m_hEvent = null;
                }
            }
        }

        /// <summary>
        /// DynamicWaitEvent implementation of a Win32 event and message loop.
        /// </summary>
        public class Win32Event : WaitEventBase
        {
            private IntPtr m_hEvent;

            /// <summary>
            /// Initializes a new instance of the <see cref="Win32Event"/> class.
            /// </summary>
            public Win32Event(bool initialState = false)
            {
                // Auto-reset event: a satisfied wait clears it again.
                m_hEvent = Kernel32.CreateEvent(IntPtr.Zero, false, initialState, null);
            }

            ~Win32Event()
            {
                Dispose(false);
            }

            public override bool Wait(int timeout)
            {
                WinMsg msg = new WinMsg();
                int remainingTimeout = timeout;

                // Waits in 50 ms slices, so timeout accuracy is about 50 ms even when no messages
                // arrive.
                uint TIMEOUT_MSECS = 50;
                uint MASK_MWMO = 0x4FF; // QS_ALLINPUT


                SetStartTime();
                IntPtr[] handles = { m_hEvent };
                // Close, quit and end-session requests taken from the queue, posted again when the wait ends.
                List<WinMsg> heldMessages = new List<WinMsg>();

                while (true)
                {
                    // Wait until signaled or new messages
                    uint hr = User32.MsgWaitForMultipleObjects(1, handles, false, TIMEOUT_MSECS, MASK_MWMO);
                    // Zero means the event was signaled; one means messages are queued; other
                    // results fall through to the timeout check.
                    if (hr == 0) // WAIT_OBJECT_0
                        return PostAgain(heldMessages, true);

                    if (CheckTimeout(timeout, ref remainingTimeout))
                        return PostAgain(heldMessages, false);

                    msg.message = 0; // reset m
                    // Pump waiting messages (PM_REMOVE)
                    while (User32.PeekMessage(out msg, IntPtr.Zero, 0, 0, 1))
                    {
                        // Keyboard, mouse and non-client mouse messages are removed and discarded,
                        // so user input is lost while waiting rather than delivered later.
                        if (((msg.message >= 0x100) && 
                            (msg.message <= 0x108)) ||
                            ((msg.message >= 0x200) && 
                            (msg.message <= 0x20A)) ||
                            ((msg.message >= 0xA1) &&
                            (msg.message <= 0xA9)))
                        {
                            // Do not directly process keyboard and mouse inputs here.
                            continue;
                        }

                        // Do not process close, quit and end-session requests here.
                        switch (msg.message)
                        {
                            // These are held without dispatch and posted again when the wait
                            // ends, so close, quit and end-session requests are not lost.
                            case 0x10: // WM_CLOSE
                            case 0x12: // WM_QUIT
                            case 0x11: // WM_QUERYENDSESSION
                                heldMessages.Add(msg);
                                break;

                            default:
                                try
                                {
                                    User32.TranslateMessage(ref msg);
                                    User32.DispatchMessage(ref msg);
                                }
                                catch (Exception)
                                {
                                    // Exceptions of dispatched messages must not break the wait loop.
                                }
                                break;
                        }

                        msg.message = 0; // reset 
                    }
                }
            }

            /// <summary>
            /// Posts the held requests again (a quit request as the thread's quit) and returns the wait's result.
            /// </summary>
            private static bool PostAgain(List<WinMsg> heldMessages, bool signalled)
            {
                foreach (WinMsg held in heldMessages)
                {
                    if (held.message == 0x12) // WM_QUIT
                        PostQuitMessage((int)held.wParam);
                    else
                        PostMessage(held.hwnd, held.message, held.wParam, held.lParam);
                }
                return signalled;
            }

            [DllImport("user32.dll")]
            private static extern bool PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

            [DllImport("user32.dll")]
            private static extern void PostQuitMessage(int nExitCode);

            public override void Set()
            {
                Kernel32.SetEvent(m_hEvent);
            }

            /// <summary>
            /// Setzt den Event-Zustand auf non-signaled.
            /// </summary>
            public override void Reset()
            {
                Kernel32.ResetEvent(m_hEvent);
            }

            protected override void Dispose(bool disposing)
            {
                try
                {
                    // Tolerates repeated calls, including from the finalizer after an explicit
                    // Dispose.
                    if (m_hEvent == IntPtr.Zero)
                        return;

                    Kernel32.CloseHandle(m_hEvent);
                    m_hEvent = IntPtr.Zero;

                }
                catch (Exception)
                { }
            }
        }
        #endregion
    }
}
