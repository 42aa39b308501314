/*
 * Holds a snapshot of a DTM's life-time values, copied once in the constructor and never changed
 * afterwards, so sorting and priority calculation work on values that cannot shift while they run.
 * The snapshot itself cannot be released because Release throws, so callers must release the live
 * object matched by SystemTag.
 */
using System;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    class LifeTimeCache : IDtmLifeTime
    {
        internal LifeTimeCache(IDtmLifeTime dtm)
        {
            // A null source is rejected at once instead of failing on the first property read.
            if (dtm == null) { throw new ArgumentNullException("dtm"); }

            SystemTag = dtm.SystemTag;
            IsActive = dtm.IsActive;
            IsRunning = dtm.IsRunning;
            HasActiveParent = dtm.HasActiveParent;
            HasActiveChild = dtm.HasActiveChild;
            LastAccessUtcTime = dtm.LastAccessUtcTime;
        }

        public Guid SystemTag 
        { 
            get; 
            private set; 
        }

        public bool IsActive
        {
            get;
            private set;
        }

        public bool IsRunning
        {
            get;
            private set;
        }

        public bool HasActiveParent
        { 
            get; 
            private set; 
        }

        public bool HasActiveChild
        { 
            get; 
            private set; 
        }

        public DateTime LastAccessUtcTime
        { 
            get; 
            private set; 
        }

        public event ActiveStateChangedEvent ActiveStateChanged;

        bool IDtmLifeTime.Release()
        {
            throw new InvalidOperationException("Should manipulate the actual object directly instead of this cache object.");
        }
    }
}
