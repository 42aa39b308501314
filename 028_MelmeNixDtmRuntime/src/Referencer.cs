using System;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Counts who holds a DTM container: each holder registers with a description and gets a token to
    /// unregister. A container without references may be released.
    /// </summary>
    public sealed class Referencer
    {
        private readonly object syncRoot;
        private readonly Dictionary<Guid, string> references = new Dictionary<Guid, string>();
        private DateTime lastAccessUtcTime = DateTime.UtcNow;

        public Referencer(object syncRoot)
        {
            this.syncRoot = syncRoot ?? new object();
        }

        public bool HasReference
        {
            get
            {
                lock (syncRoot)
                {
                    return references.Count > 0;
                }
            }
        }

        /// <summary>When a reference was last added or removed (UTC).</summary>
        public DateTime LastAccessUtcTime
        {
            get
            {
                lock (syncRoot)
                {
                    return lastAccessUtcTime;
                }
            }
        }

        public Guid Register(object owner, string description)
        {
            var token = Guid.NewGuid();
            lock (syncRoot)
            {
                references.Add(token, (owner != null ? owner.GetType().Name : "?") + ": " + description);
                lastAccessUtcTime = DateTime.UtcNow;
            }

            return token;
        }

        /// <summary>Removes the reference; true while other references remain.</summary>
        public bool Unregister(Guid token)
        {
            lock (syncRoot)
            {
                references.Remove(token);
                lastAccessUtcTime = DateTime.UtcNow;
                return references.Count > 0;
            }
        }

        /// <summary>Who holds references, one line each.</summary>
        public string[] GetReferenceInfo()
        {
            lock (syncRoot)
            {
                return references.Values.ToArray();
            }
        }
    }
}
