namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Threading;
    using MelmeNix.Exceptions;
    using MelmeNix.Runtime.Resources;
    using MelmeNix.Runtime.WinApi;

    /// <summary>
    /// A single threaded apartment class. It serves as DTM apartment for the surrogate unit.
    /// </summary>
    internal sealed class SingleThreadedApartment : IDisposable
    {
        /// <summary>
        /// Wake mask for all kinds of input (QS_ALLINPUT).
        /// </summary>
        private const uint QsAllInput = 0x04FFU;

        /// <summary>
        /// Wait result indicating that input is available in the queue (WAIT_OBJECT_0 + 1).
        /// </summary>
        private const uint WaitMessageAvailable = 1U;

        /// <summary>
        /// Wait result indicating that the timeout passed by (WAIT_TIMEOUT).
        /// </summary>
        private const uint WaitTimeout = 258U;

        /// <summary>
        /// Flag removing peeked messages from the queue (PM_REMOVE).
        /// </summary>
        private const uint PmRemove = 1U;

        /// <summary>
        /// Handle to the event being signalled when the STA thread should be shut down.
        /// </summary>
        private IntPtr _handleForShutdownEvent;

        /// <summary>
        /// The apartment thread.
        /// </summary>
        private Thread _staThread;

        /// <summary>
        /// Event signalling that is startup operation of the STA thread is finished.
        /// </summary>
        private AutoResetEvent _startFinishedEvent;

        /// <summary>
        /// Flag indicating whether the STA thread should be terminated.
        /// </summary>
        private bool _terminated;

        /// <summary>
        /// Initializes a new instance of the <see cref="SingleThreadedApartment"/> class.
        /// </summary>
        public SingleThreadedApartment()
        {
            // A zero handle marks that no shutdown event exists yet; Start creates it.
            this._handleForShutdownEvent = IntPtr.Zero;
        }

        /// <summary>
        /// Finalizes an instance of the <see cref="SingleThreadedApartment"/> class.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~SingleThreadedApartment()
        {
            // The finalizer only drops the start event reference; it neither stops the thread nor
            // closes the handle.
            this.Dispose(false);
        }

        /// <summary>
        /// Starts the STA thread.
        /// </summary>
        /// <param name="apartmentThreadName">The name of the thread.</param>
        public void Start(string apartmentThreadName)
        {
            // One thread per instance; a second Start without Terminate throws.
            if (this._staThread != null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaAlreadyRunning);
            }

            try
            {
                // Auto-reset event that lets Start block until the new thread has begun running.
                this._startFinishedEvent = new AutoResetEvent(false);

                // create event not initially signalled
                this._handleForShutdownEvent = Kernel32WinApi.CreateEvent(IntPtr.Zero, false, false, null);
                this._terminated = false;

                // The shutdown event created above is auto-reset and initially not signalled.
                this._staThread = new Thread(() =>
                {
                    // signal that starting the STA thread is finished
                    this._startFinishedEvent.Set();

                    try
                    {
                        // during its lifetime the STA thread will process window messages until a shutdown message (is received)
                        IntPtr[] handles = new[] { this._handleForShutdownEvent };
                        do
                        {
                            // The 1000 ms timeout makes the loop recheck _terminated at least once
                            // a second even if the event is missed.
                            uint reason = User32WinApi.MsgWaitForMultipleObjects(1U, handles, false, 1000U, QsAllInput);

                            switch (reason)
                            {
                                // window message available
                                case WaitMessageAvailable:
                                    {
                                        MSG msg;

                                        // Drains the whole queue, because the wait reports only
                                        // input that arrived since the queue was last examined.
                                        while (User32WinApi.PeekMessage(out msg, IntPtr.Zero, 0U, 0U, PmRemove))
                                        {
                                            User32WinApi.TranslateMessage(ref msg);
                                            User32WinApi.DispatchMessage(ref msg);
                                        }

                                        break;
                                    }

                                // wait timeout passed by
                                case WaitTimeout:
                                    {
                                        break;
                                    }

                                // event signalled for thread shutdown or waiting failed
                                default:
                                    {
                                        // terminate thread
                                        return;
                                    }
                            }
                        }
                        while (!this._terminated);
                    }
                    catch (ThreadAbortException)
                    {
                    }
                })
                {
                    // A background thread does not keep the process alive if Terminate is never
                    // called.
                    Name = apartmentThreadName, IsBackground = true
                };

                // The apartment state must be set before Start; it cannot be changed afterwards.
                this._staThread.SetApartmentState(ApartmentState.STA);
                this._staThread.Start();

                // wait until STA thread has performed initial startup operation
                this._startFinishedEvent.WaitOne();
            }
            catch (Exception)
            {
                // On any failure the thread reference is dropped without rethrowing, so Start can
                // be called again.
                this._staThread = null;
            }
            finally
            {
                // The event is only needed during Start, so the reference is released on every
                // path.
                this._startFinishedEvent = null;
            }
        }

        /// <summary>
        /// Stops the STA thread.
        /// </summary>
        public void Terminate()
        {
            // Terminate requires a prior successful Start.
            if (this._staThread == null)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaIsNotRunning);
            }

            // signal STA thread to shutdown
            Kernel32WinApi.SetEvent(this._handleForShutdownEvent);
            // The flag also stops the loop at its next timeout should the event not wake it.
            this._terminated = true;

            // Waits at most 30000 ms (30 s) for the loop to exit.
            this._staThread.Join(30000);

            // The handle is closed and zeroed so it is never signalled or closed twice.
            Kernel32WinApi.CloseHandle(this._handleForShutdownEvent);
            this._handleForShutdownEvent = IntPtr.Zero;

            this._staThread = null;
        }

        /// <summary>
        /// Creating instances inside the apartment is not supported; this method always throws.
        /// </summary>
        /// <param name="progId">The prog id of the object to create.</param>
        /// <returns>Never returns.</returns>
        public object CreateInstance(string progId)
        {
            // Creating instances inside the apartment is not supported; the method always throws.
            throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionStaIsNotRunning);
        }

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Cleans up resources.
        /// </summary>
        /// <param name="disposing">Flag, indicating whether the finalizer calls this method.</param>
        private void Dispose(bool disposing)
        {
            // On the finalizer path no other object is touched, since it may already have been
            // finalized.
            if (!disposing)
            {
                // cleanup in finalizer
                this._startFinishedEvent = null;
                return;
            }

            // terminate the STA thread unless already done
            if (!this._terminated && this._staThread != null)
            {
                // _terminated is only set by Terminate, so the thread is stopped once.
                this.Terminate();
            }

            if (this._startFinishedEvent != null)
            {
                this._startFinishedEvent.Close();
                this._startFinishedEvent = null;
            }
        }
    }
}
