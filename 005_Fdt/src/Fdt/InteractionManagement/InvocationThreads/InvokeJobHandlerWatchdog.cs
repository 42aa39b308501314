/*
 * Polls the registered invocation-thread job handlers from a timer every 250 ms and writes a debug
 * line for each one whose IsWorkerThreadBlocked is true. Handlers register and unregister under a
 * lock. The timer callback copies the list under that same lock and checks the copy outside it.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Threading;

namespace Fdt.InteractionManagement.InvocationThreads
{
    /// <summary>
    /// Watches the invocation threads of an interaction manager and reports a thread that is kept
    /// waiting by a job (a callback or event handler that blocks).
    /// </summary>
    internal class InvokeJobHandlerWatchdog : IDisposable
    {
        /// <summary>
        /// Used as both the first due time and the period of the timer, in milliseconds.
        /// </summary>
        private const Int32 CheckIntervalMs = 250;

        private readonly List<InvokeJobHandler> _jobHandlers;
        private readonly Object _jobHandlersLock;
        private Timer _timer;

        public InvokeJobHandlerWatchdog()
        {
            _jobHandlers = new List<InvokeJobHandler>();
            _jobHandlersLock = new Object();
            // Checking starts with construction; the first check runs 250 ms later.
            _timer = new Timer(CheckJobHandlers, null, CheckIntervalMs, CheckIntervalMs);
        }

        public void RegisterJobHandler(InvokeJobHandler jobHandler)
        {
            lock (_jobHandlersLock)
            {
                _jobHandlers.Add(jobHandler);
            }
        }

        public void UnregisterJobHandler(InvokeJobHandler jobHandler)
        {
            lock (_jobHandlersLock)
            {
                _jobHandlers.Remove(jobHandler);
            }
        }

        public void Dispose()
        {
            if (_timer != null)
            {
                _timer.Dispose();
                // Nulling the field makes a second Dispose skip the timer step.
                _timer = null;
            }

            lock (_jobHandlersLock)
            {
                _jobHandlers.Clear();
            }
        }

        private void CheckJobHandlers(object state)
        {
            InvokeJobHandler[] jobHandlers;
            lock (_jobHandlersLock)
            {
                // The snapshot lets handlers register or unregister while the loop runs, without
                // changing the list being iterated.
                jobHandlers = _jobHandlers.ToArray();
            }

            foreach (var jobHandler in jobHandlers)
            {
                // A handler that stays blocked is reported again on every tick, and its hash code
                // tells handlers apart in the output. Debug.WriteLine only writes in builds that
                // define DEBUG.
                if (jobHandler.IsWorkerThreadBlocked)
                {
                    Debug.WriteLine(string.Format(CultureInfo.InvariantCulture,
                        "Interaction manager: an invocation thread is blocked by a callback or event handler ({0}).", jobHandler.GetHashCode()));
                }
            }
        }
    }
}
