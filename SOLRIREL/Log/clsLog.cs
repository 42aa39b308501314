/*
 * Appends each entry to an in-memory list under a lock and reports it to listeners at once, in one
 * synchronous call. Collection hands out snapshots of that list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using JALREFEN.Classes;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using SOLRIREL.General;

namespace SOLRIREL.Log
{
    /// <summary>
    /// The log of the kernel's and the add-ins' messages; every entry is also raised as LogEvent
    /// (the frame's file logging listens to it).
    /// </summary>
    public class clsLog : IQuaneVelLog
    {
        private readonly List<QuaneVelLogDescriptor> m_Entries = new List<QuaneVelLogDescriptor>();

        public event EventHandler<QuaneVelEventActionLogDescriptorArgs> AddEvent;
        public event EventHandler<QuaneVelEventActionBaseArgs> ClearEvent;
        public event EventHandler<QuaneVelEventLogDescriptorArgs> LogEvent;
        public event EventHandler<QuaneVelEventBaseArgs> LogActiveEvent;

        public IAsyncResult BeginAdd(string invokeid, IQuaneVelDescriptor src, IQuaneVelDescriptor dest, QuaneVelEnumLogTyp typ, string desc, AsyncCallback callback, object state)
        {
            // The entry is built from the arguments before the lock is taken, so only the append
            // is locked.
            QuaneVelLogDescriptor entry = new QuaneVelLogDescriptor(src, dest, typ, desc);
            lock (m_Entries)
            {
                m_Entries.Add(entry);
            }
            // Both events fire outside the lock: LogEvent first, then AddEvent with invokeid and
            // success true.
            LogEvent?.Invoke(this, new QuaneVelEventLogDescriptorArgs(entry));
            AddEvent?.Invoke(this, new QuaneVelEventActionLogDescriptorArgs(invokeid, true, null, entry));
            // Already completed; EndAdd returns this same entry.
            return clsAsyncAction.Completed(entry, callback, state);
        }

        public QuaneVelLogDescriptor EndAdd(IAsyncResult asyncResult)
        {
            return clsAsyncAction.End<QuaneVelLogDescriptor>(asyncResult);
        }

        public ReadOnlyCollection<QuaneVelLogDescriptor> Collection
        {
            // A copy taken under the lock, so later additions do not show in it.
            get { lock (m_Entries) { return new List<QuaneVelLogDescriptor>(m_Entries).AsReadOnly(); } }
        }

        /// <summary>
        /// This log reports itself as always active.
        /// </summary>
        public bool LogActive { get { return true; } }

        public IAsyncResult BeginClear(string invokeid, AsyncCallback callback, object state)
        {
            throw new NotImplementedException();
        }

        public bool EndClear(IAsyncResult asyncResult)
        {
            throw new NotImplementedException();
        }
    }
}
