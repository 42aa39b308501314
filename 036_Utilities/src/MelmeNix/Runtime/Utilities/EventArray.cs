using System;
using System.Threading;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Event iterator class to wait during the SAF tasks.
    /// </summary>
    public class EventArray : IDisposable
    {
        #region Private Fields

        /// <summary>
        /// Every event starts signaled, so the first wait passes at once without a Set.
        /// </summary>
        private readonly Int32 m_EventArraySize;
        private readonly EventWaitHandle[] m_AutoResetEventArray;

        #endregion

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="EventArray"/> class.
        /// </summary>
        /// <param name="size">The size.</param>
        public EventArray(int size)
        {
            m_EventArraySize = size;
            m_AutoResetEventArray = new EventWaitHandle[m_EventArraySize];

            for (var i = 0; i < m_EventArraySize; i++)
            {
                // Auto-reset: each satisfied wait consumes the signal of that one event.
                m_AutoResetEventArray[i] = new AutoResetEvent(true);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Releases all the globals.
        /// </summary>
        public void Dispose()
        {
            for (var i = 0; i < m_EventArraySize; i++)
            {
                m_AutoResetEventArray[i].Close();
            }
        }

        /// <summary>
        /// Waits for all (blocking).
        /// </summary>
        /// <param name="millisecondsTimeout">The milliseconds timeout.</param>
        /// <returns>Returns true if the wait can be resumed due to a global signaling.</returns>
        public bool WaitAll(int millisecondsTimeout = -1)
        {
            var waitHandleArray = m_AutoResetEventArray;

            // Returns false on timeout; on success the wait resets every auto-reset event, so
            // each is set again and all slots stay free.
            var signaled = WaitHandle.WaitAll(waitHandleArray, millisecondsTimeout);
            if (signaled)
            {
                for (var i = 0; i < m_EventArraySize; i++)
                {
                    m_AutoResetEventArray[i].Set();
                }
            }

            return signaled;
        }

        /// <summary>
        /// Sets the event.
        /// </summary>
        /// <param name="index">The index.</param>
        public void SetEvent(int index)
        {
            m_AutoResetEventArray[index].Set();
        }

        /// <summary>
        /// Requests the event.
        /// </summary>
        /// <param name="millisecondsTimeout">The milliseconds timeout.</param>
        /// <returns>The number of signaled events.</returns>
        public int RequestEvent(int millisecondsTimeout = -1)
        {
            var waitHandleArray = m_AutoResetEventArray;

            // Returns the index of a signaled event (the lowest one when several are) and resets
            // only that one; WaitTimeout (258) on timeout.
            return WaitHandle.WaitAny(waitHandleArray, millisecondsTimeout);
        }

        /// <summary>
        /// Releases the event.
        /// </summary>
        /// <param name="index">The index.</param>
        public void ReleaseEvent(int index)
        {
            // Same effect as SetEvent; it gives back the slot that RequestEvent took.
            m_AutoResetEventArray[index].Set();
        }

        #endregion
    }
}
