using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using MelmeNix.Runtime.WinApi;

namespace MelmeNix.Runtime.Utilities {
    /// <summary>
    /// This class implements the WaitOne method for two different cases,
    /// if there is a message loop for the current thread and if there is none.
    /// </summary>
    internal class DynamicWaitEvent : IDisposable {
        private readonly bool _withMessageLoop;
        private WaitEventBase _waitHandle;
        private readonly object _sync = new object();

        /// <summary>
        /// With a message loop, waits pump Windows messages through a Win32 event. Without one, a
        /// plain AutoResetEvent is used.
        /// </summary>
        public DynamicWaitEvent(bool withMessageLoop, bool initialState = false) {
            _withMessageLoop = withMessageLoop;
            if (_withMessageLoop) {
                _waitHandle = new Win32Event(initialState);
            } else {
                _waitHandle = new WaitHandleEvent(initialState);
            }
        }

        public bool HasMessageLoop {
            get { return _withMessageLoop; }
        }

        /// <summary>
        /// Runs func on a thread pool thread while this thread pumps messages until func completes.
        /// A timeout of -1 waits forever.
        /// </summary>
        public static T InvokeWithMessageLoop<T>(Func<T> func, int timeout = -1, string operation = null) {
            using (var waitEvent = new DynamicWaitEvent(true, false)) {
                // The completion callback signals the event passed as state, which ends the Wait
                // below.
                var result = func.BeginInvoke(state => ((DynamicWaitEvent)state.AsyncState).Set(), waitEvent);
                bool successful = waitEvent.Wait(timeout);
                if (!successful) {
                    string msg = string.Format("The operation [{0}] has not finished in {1} ms.", operation, timeout);
                    throw new TimeoutException(msg);
                }
                // EndInvoke rethrows any exception raised by func.
                return func.EndInvoke(result);
            }
        }


        /// <summary>
        /// This method is like WaitHandle.WaitOne. The dynamic type of the event will be
        /// evaluated and the appropriate method will be called.
        /// </summary>
        /// <param name="timeout">Time out value in milliseconds</param>
        /// <returns>True if event was set. False on time out.</returns>
        [WaitMethod]
        public bool Wait(int timeout) {
            bool signaled = _waitHandle.Wait(timeout);
            return signaled;
        }

        public void Set() {
            lock (_sync) {
                if (_waitHandle != null)
                    _waitHandle.Set();
            }
        }

        public void Reset() {
            _waitHandle.Reset();
        }

        /// <summary>
        /// Restarts the timeout measurement from now, so a running wait gets its full timeout
        /// again.
        /// </summary>
        public void ResetTimeout() {
            _waitHandle.ResetTimeout();
        }

        /// <summary>
        /// Returns true when any caller frame, skipping this method itself, carries WaitMethod,
        /// which means this is a reentrant call made from inside a pumped wait.
        /// </summary>
        public static bool IsInCallStack() {
            var stackTrace = new StackTrace(1, false);
            StackFrame[] stackFrames = stackTrace.GetFrames();
            if (stackFrames != null) {
                foreach (StackFrame stackFrame in stackFrames) {
                    MethodBase method = stackFrame.GetMethod();
                    if (method.GetCustomAttributes(typeof(WaitMethodAttribute), false).Any()) {
                        return true;
                    }
                }
            }
            return false;
        }

        public void Dispose() {
            lock (_sync) {
                if (_waitHandle != null) {
                    _waitHandle.Dispose();
                    _waitHandle = null;
                }
            }
        }

        [AttributeUsage(AttributeTargets.Method)]
        private class WaitMethodAttribute : Attribute {
        }

        #region WaitEvent helper classes

        internal abstract class WaitEventBase : IDisposable {
            protected DateTime StartTime { get; set; }

            public abstract bool Wait(int timeout);
            public abstract void Set();
            public abstract void Reset();

            public void ResetTimeout() {
                StartTime = DateTime.UtcNow;
            }

            public void Dispose() {
                Dispose(true);
            }

            protected virtual void Dispose(bool disposing) {
            }

            protected void SetStartTime() {
                StartTime = DateTime.UtcNow;
            }

            /// <summary>
            /// Returns true once the elapsed time reaches timeout and otherwise updates
            /// remainingTime. For example, a timeout of 1000 after 300 ms elapsed gives 700.
            /// Infinite never expires.
            /// </summary>
            protected bool CheckTimeout(int timeout, ref int remainingTime) {
                if (timeout == Timeout.Infinite)
                    return false;

                // timeout detection uses real world time (UTC) to detect
                // thread suspend in the timespan using an immediately following message loop
                TimeSpan timespan = DateTime.UtcNow - StartTime;
                if (timespan.TotalMilliseconds >= timeout)
                    return true;

                remainingTime = timeout - (int)timespan.TotalMilliseconds;
                return false;
            }
        }

        internal class WaitHandleEvent : WaitEventBase {
            private AutoResetEvent _waitHandle;

            public WaitHandleEvent(bool initialState) {
                _waitHandle = new AutoResetEvent(initialState);
            }

            public override bool Wait(int timeout) {
                int remainingTime = timeout;

                SetStartTime();

                // Loops because the elapsed time is checked against the wall clock and not just
                // the WaitOne return.
                do {
                    if (_waitHandle.WaitOne(remainingTime, false))
                        return true;
                } while (!CheckTimeout(timeout, ref remainingTime));

                return false;
            }

            public override void Set() {
                _waitHandle.Set();
            }

            public override void Reset() {
                _waitHandle.Reset();
            }

            protected override void Dispose(bool disposing) {
                if (disposing && _waitHandle != null) {
                    _waitHandle.Close();
                    _waitHandle = null;
                }
            }
        }

        internal class Win32Event : WaitEventBase {
            private IntPtr _waitHandle;

            public Win32Event(bool initialState = false) {
                // An auto-reset event: a successful wait consumes the signal.
                _waitHandle = Kernel32WinApi.CreateEvent(IntPtr.Zero, false, initialState, null);
            }

            /// <summary>
            /// Destructor
            /// </summary>
            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
            ~Win32Event() {
                Dispose(false);
            }

            /// <summary>
            /// The method returns on the following conditions:
            /// - event is signalled
            /// - time out exceeded
            /// - event was not created or open
            /// </summary>
            /// <param name="timeout">time out in ms</param>
            /// <returns>True if object was signalled by any other thread or process. False on time out.</returns>
            public override bool Wait(int timeout) {
                MSG msg = new MSG();

                int remainingTime = timeout;

                SetStartTime();

                var handles = new[] { _waitHandle };
                // Close, quit and end-session requests taken from the queue, posted again when the wait ends.
                var heldMessages = new List<MSG>();

                // Wakes at least every 50 ms, or sooner on input, so the timeout is checked
                // regularly and messages are pumped while waiting.
                while (true) {
                    // Wait for set event or messages
                    const uint waitTime = 50; //ms
                    const uint flags = 0x4FF; // QS_ALLINPUT
                    uint result = User32WinApi.MsgWaitForMultipleObjects(1, handles, false, waitTime, flags);

                    // timeout or message/event detected
                    switch (result) {
                        // object's event was set
                        case 0:
                            return PostAgain(heldMessages, true);

                        // message arrived or time out
                        default:
                            // Timeouts are checked only on wakeups without a signal, so an event
                            // set just at the deadline still returns true.
                            if (CheckTimeout(timeout, ref remainingTime))
                                return PostAgain(heldMessages, false);

                            msg.Message = WinApi.User32WinApi.WM_NULL;
                            while (User32WinApi.PeekMessage(out msg, IntPtr.Zero, 0, 0, WinApi.User32WinApi.PM_REMOVE)) {
                                uint currentMessage = msg.Message;

                                // any Mouse message
                                bool isMouseMessage = (currentMessage >= 0x200 && currentMessage <= 0x20A) ||
                                                      (currentMessage >= 0xA1 && currentMessage <= 0xA9);

                                // any Keyboard Message
                                bool isKeyboardMessage = (currentMessage >= 0x100 && currentMessage <= 0x108);

                                if (!isMouseMessage && !isKeyboardMessage) {
                                    // close, quit and end session messages are not dispatched but posted again when the wait ends
                                    bool isCloseRelated = (currentMessage == 0x10 || currentMessage == 0x12 || currentMessage == 0x11);

                                    if (isCloseRelated) {
                                        heldMessages.Add(msg);
                                    } else {
                                        try {
                                            // Translate messages from virtual-key messages into character messages.
                                            User32WinApi.TranslateMessage(ref msg);

                                            // Send message to the window procedure 
                                            User32WinApi.DispatchMessage(ref msg);
                                        }
                                        catch (Exception ex) {
                                            // The exception is caught and the message text is
                                            // built, but nothing is logged, so pumping continues.
                                            string exception =
                                                "!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!\n" +
                                                "Exception caught in DynamicWaitHandle.MessagePump():\n" +
                                                ex.Message + "\n" +
                                                "!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!";
                                        }
                                    }
                                }

                                msg.Message = WinApi.User32WinApi.WM_NULL;
                            }
                            break;
                    }
                }
            }

            /// <summary>
            /// Posts the held requests again (a quit request as the thread's quit) and returns the wait's result.
            /// </summary>
            private static bool PostAgain(List<MSG> heldMessages, bool signaled) {
                foreach (MSG held in heldMessages) {
                    if (held.Message == 0x12) // WM_QUIT
                        PostQuitMessage((int)held.WParam);
                    else
                        PostMessage(held.HWnd, held.Message, new IntPtr(held.WParam), new IntPtr(held.LParam));
                }
                return signaled;
            }

            [DllImport("user32.dll")]
            private static extern bool PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

            [DllImport("user32.dll")]
            private static extern void PostQuitMessage(int nExitCode);

            public override void Set() {
                Kernel32WinApi.SetEvent(_waitHandle);
            }

            public override void Reset() {
                Kernel32WinApi.ResetEvent(_waitHandle);
            }

            /// <summary>
            /// Runs from both Dispose and the finalizer, and a handle that is already zero is
            /// skipped, so closing twice is harmless.
            /// </summary>
            protected override void Dispose(bool disposing) {
                try {
                    if (_waitHandle == IntPtr.Zero)
                        return;

                    Kernel32WinApi.CloseHandle(_waitHandle);
                    _waitHandle = IntPtr.Zero;
                }
                catch (Exception) {
                }
            }
        }

        #endregion
    }
}
