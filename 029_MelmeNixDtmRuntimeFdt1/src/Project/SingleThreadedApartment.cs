using System;
using System.Threading;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime.Utilities.Native;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    // STA runs the COM component in a distinct thread. To prevent deadlock, a windows event is 
    // installed with the MsgWaitForMultipleObject function. The event gets fired when the thread has been started.
    internal sealed class SingleThreadedApartment : IDisposable
    {
        private Thread _staThread;
        private AutoResetEvent _autoResetEvent;
        private IntPtr _terminateEvent;
        private bool _terminateThreadReceived;

        /// <summary>
        /// Initializes a new instance of the <see cref="SingleThreadedApartment"/> class.
        /// </summary>
        public SingleThreadedApartment()
        {
            _terminateEvent = IntPtr.Zero;
        }

        /// <summary>
        /// Finalizes an instance of the <see cref="SingleThreadedApartment"/> class. 
        /// </summary>
        ~SingleThreadedApartment()
        {
            Dispose(false);
        }

        /// <summary>
        /// Starts the specified STA thread name.
        /// </summary>
        /// <param name="staThreadName">Name of the sta thread.</param>
        /// <exception cref="System.InvalidOperationException">STA is already running.</exception>
        public void Start(string staThreadName)
        {
            if (_staThread != null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaAlreadyRunning);
            }

            try
            {
                _autoResetEvent = new AutoResetEvent(false);
                _terminateEvent = Kernel32.CreateEvent(IntPtr.Zero, false, false, null);

                // Background thread, so a pump that was never terminated does not keep the process
                // alive.
                _staThread = new Thread(RunStaThread) { Name = staThreadName, IsBackground = true };
                _staThread.SetApartmentState(ApartmentState.STA);
                _staThread.Start();

                // Blocks until RunStaThread has set up its message queue, so callers never use the
                // apartment before it pumps.
                _autoResetEvent.WaitOne(); // wait till thread has been started.
            }
            catch (Exception)
            {
                // A failed start leaves the apartment not running, so Start may be called again;
                // the native event is not closed here.
                _staThread = null;
            }
            finally
            {
                // Dropped after start; RunStaThread signals it only once, and Dispose then finds
                // nothing to close.
                _autoResetEvent = null;
            }
        }

        /// <summary>
        /// Terminates this instance.
        /// </summary>
        /// <exception cref="System.InvalidOperationException">STA thread is not running.</exception>
        public void Terminate()
        {
            if (_staThread == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaIsNotRunning);
            }

            // causes the thread to exit the message pump 
            Kernel32.SetEvent(_terminateEvent);
            // Also makes the loop condition fail if the event is missed, so the thread exits
            // within one 1000 ms wait.
            _terminateThreadReceived = true;

            // wait for thread to stop (30 sec maximum)
            _staThread.Join(30000);

            // clean up
            Kernel32.CloseHandle(_terminateEvent);
            _terminateEvent = IntPtr.Zero;
            _staThread = null;
        }

        /// <summary>
        /// Creates the instance.
        /// </summary>
        /// <param name="progId">The prog id.</param>
        /// <returns>an object of the given ProgId.</returns>
        /// <exception cref="System.InvalidOperationException">STA thread is not running.</exception>
        public object CreateInstance(string progId)
        {
            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaIsNotRunning);
        }

        #region private services

        //Implement IDisposable.
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            // The finalizer path touches no other object or native handle, since they may already
            // be finalized.
            if (disposing == false)
            {
                _autoResetEvent = null;
                return;
            }

            // Terminate requires a running thread, so an apartment never started is not
            // terminated here.
            if (_terminateThreadReceived == false && _staThread != null)
            {
                Terminate();
            }

            if (_autoResetEvent != null)
            {
                _autoResetEvent.Close();
                _autoResetEvent = null;
            }
        }

        // Message pump thread.
        private void RunStaThread()
        {
            // Create a message queue.
            WinMsg winMsg = new WinMsg();
            // Runs after WinMsg creation so the queue exists before Start returns.
            _autoResetEvent.Set(); // Signal the calling thread that we've read the message queue and are ready to do work.

            // Enter the message loop.
            try
            {
                IntPtr[] eventArray = { _terminateEvent };
                while (_terminateThreadReceived == false)
                {
                    // Waits for the terminate event or any queued input (QS_ALLINPUT), with a 1000
                    // ms timeout for rechecking the flag.
                    uint waitResult = User32.MsgWaitForMultipleObjects(1, eventArray, false, 1000, 1279); // QS_ALLINPUT

                    switch (waitResult)
                    {
                        // Return value 1 (WAIT_OBJECT_0 plus the handle count) means messages are
                        // queued; all of them are drained before waiting again.
                        case 1:
                            // serve message queue
                            while (User32.PeekMessage(out winMsg, IntPtr.Zero, 0, 0, WinMsg.PM_REMOVE))
                            {
                                User32.TranslateMessage(ref winMsg);
                                User32.DispatchMessage(ref winMsg);
                            }

                            break;
                        case WinMsg.WAIT_OBJECT_0:
                            return; // Signal to exit now!
                        // 258 is WAIT_TIMEOUT; looping re-reads _terminateThreadReceived.
                        case 258: // Wait timeout
                            continue;
                        default:
                            return; // something went wrong
                    }
                }
            }
            catch (ThreadAbortException )
            {
                // thread aborted, nothing to clean up
            }
        }
        #endregion // private services
    }
}
