/*
 * Holds a fixed copy of another IDtmLifeTime's tag, state flags and last access time, read once in
 * the constructor. None of the values change afterwards, because every setter is private and
 * called only from the constructor.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    [SuppressMessage("Style", "IDE0078:Use pattern matching", Justification = "<Pending>")]
    internal class LifeTimeCache : IDtmLifeTime
    {
        private Guid _systemTag;
        private bool _isActive;
        private bool _isRunning;
        private bool _hasActiveParent;
        private bool _hasActiveChild;
        private DateTime _lastAccesTime;

        internal LifeTimeCache(IDtmLifeTime dtm)
        {
            // A null source is rejected before any field is read, so every instance holds copied
            // values.
            if (dtm == null)
            {
                throw new ArgumentNullException(nameof(dtm));
            }

            // Each value is read once from the source, so later changes to the source do not show
            // here.
            SetSystemTag(dtm.SystemTag);
            SetIsActive(dtm.IsActive);
            SetIsRunning(dtm.IsRunning);
            SetHasActiveParent(dtm.HasActiveParent);
            SetHasActiveChild(dtm.HasActiveChild);
            SetLastAccessUtcTime(dtm.LastAccessUtcTime);
        }

        public Guid SystemTag => _systemTag;

        private void SetSystemTag(Guid systemTag)
        {
            _systemTag = systemTag;
        }

        public bool IsActive => _isActive;

        private void SetIsActive(bool active)
        {
            _isActive = active;
        }

        public bool IsRunning => _isRunning;

        private void SetIsRunning(bool isRunning)
        {
            _isRunning = isRunning;
        }

        public bool HasActiveParent => _hasActiveParent;

        private void SetHasActiveParent(bool hasActiveParent)
        {
            _hasActiveParent = hasActiveParent;
        }

        public bool HasActiveChild => _hasActiveChild;

        private void SetHasActiveChild(bool hasActiveChild)
        {
            _hasActiveChild = hasActiveChild;
        }

        /// <summary>
        /// This is the source's last access time at the moment of copying, not a live value.
        /// </summary>
        public DateTime LastAccessUtcTime => _lastAccesTime;

        private void SetLastAccessUtcTime(DateTime lastAccesTime)
        {
            _lastAccesTime = lastAccesTime;
        }

        public event ActiveStateChangedEvent ActiveStateChanged;

        /// <summary>
        /// The snapshot cannot release anything: calling Release through the interface always
        /// throws InvalidOperationException.
        /// </summary>
        bool IDtmLifeTime.Release()
        {
            throw new InvalidOperationException();
        }
    }

}
