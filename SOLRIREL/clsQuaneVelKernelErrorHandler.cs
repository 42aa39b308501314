/*
 * Keeps the kernel's error list for the status bar indicator and tells listeners of each change
 * through three events, reached only through the explicit IQuaneVelErrorHandler members. Each
 * Begin method does its work at once, raises its event, and passes its result, callback and state
 * to clsAsyncAction.Completed; the matching End method reads that result back through
 * clsAsyncAction.End. Add and Clear change the list under a lock on the list and raise their event
 * after the lock is released. Collection copies the list under the same lock.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using JALREFEN.Classes;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL
{
    /// <summary>
    /// The error list behind the frame's status bar indicator: errors stay listed until cleared;
    /// acknowledging only tells the listeners that the user has seen them.
    /// </summary>
    public partial class clsQuaneVelKernel : IQuaneVelErrorHandler
    {
        /// <summary>
        /// Each access in this file locks on the list itself.
        /// </summary>
        private readonly List<QuaneVelErrorDescriptor> m_ErrorList = new List<QuaneVelErrorDescriptor>();

        private event EventHandler<QuaneVelEventActionBaseArgs> m_AcknowledgeEvent;
        private event EventHandler<QuaneVelEventActionErrorDescriptorArgs> m_ErrorAddEvent;
        private event EventHandler<QuaneVelEventActionBaseArgs> m_ErrorClearEvent;

        event EventHandler<QuaneVelEventActionBaseArgs> IQuaneVelErrorHandler.AcknowledgeEvent
        {
            add { m_AcknowledgeEvent += value; }
            remove { m_AcknowledgeEvent -= value; }
        }

        event EventHandler<QuaneVelEventActionErrorDescriptorArgs> IQuaneVelErrorHandler.AddEvent
        {
            add { m_ErrorAddEvent += value; }
            remove { m_ErrorAddEvent -= value; }
        }

        event EventHandler<QuaneVelEventActionBaseArgs> IQuaneVelErrorHandler.ClearEvent
        {
            add { m_ErrorClearEvent += value; }
            remove { m_ErrorClearEvent -= value; }
        }

        IAsyncResult IQuaneVelErrorHandler.BeginAcknowledge(string invokeid, AsyncCallback callback, object state)
        {
            m_AcknowledgeEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        bool IQuaneVelErrorHandler.EndAcknowledge(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }

        IAsyncResult IQuaneVelErrorHandler.BeginAdd(string invokeid, IQuaneVelDescriptor src, string desc, AsyncCallback callback, object state)
        {
            // Each call makes a new descriptor, so the same source and text reported twice are
            // listed twice.
            QuaneVelErrorDescriptor error = new QuaneVelErrorDescriptor(src, desc);
            lock (m_ErrorList)
            {
                m_ErrorList.Add(error);
            }
            // Listener code never runs while the list is locked, and a handler that reads
            // Collection already sees the new entry.
            m_ErrorAddEvent?.Invoke(this, new QuaneVelEventActionErrorDescriptorArgs(invokeid, true, null, error));
            return clsAsyncAction.Completed(error, callback, state);
        }

        QuaneVelErrorDescriptor IQuaneVelErrorHandler.EndAdd(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<QuaneVelErrorDescriptor>(asyncResult);
        }

        ReadOnlyCollection<QuaneVelErrorDescriptor> IQuaneVelErrorHandler.Collection
        {
            get
            {
                lock (m_ErrorList)
                {
                    // Readers get a snapshot: later adds or clears don't change it, and with no
                    // errors it is empty, not null.
                    return new List<QuaneVelErrorDescriptor>(m_ErrorList).AsReadOnly();
                }
            }
        }

        IAsyncResult IQuaneVelErrorHandler.BeginClear(string invokeid, AsyncCallback callback, object state)
        {
            lock (m_ErrorList)
            {
                m_ErrorList.Clear();
            }
            // One ClearEvent covers the whole list, and it is raised even when the list was
            // already empty.
            m_ErrorClearEvent?.Invoke(this, new QuaneVelEventActionBaseArgs(invokeid, true, null));
            return clsAsyncAction.Completed(true, callback, state);
        }

        bool IQuaneVelErrorHandler.EndClear(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<bool>(asyncResult);
        }
    }
}
